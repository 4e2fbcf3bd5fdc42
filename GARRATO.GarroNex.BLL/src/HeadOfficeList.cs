using System;
using System.Data;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// ReadOnly collection HeadOfficeList
    /// </summary>
    [Serializable()]
    public class HeadOfficeList : ReadOnlyCollectionBase
    {
        protected HeadOfficeList()
        {
        }

        // *** Business methods ***
        // through strong typing you get strong object readability 
        public new HeadOfficeListInfo this[int Item]
        {
            get { return (HeadOfficeListInfo)List[Item]; }
        }
        // display text of the item with the given ID
        public string this[Guid ItemID]
        {
            get
            {
                foreach (HeadOfficeListInfo child in this.List)
                {
                    if (child.mHeadOffice.Value == ItemID)
                        return child.mHeadOffice.Display;
                }
                return "Missing: " + ItemID.ToString();
            }
        }
        public bool Contains(HeadOfficeListInfo obj)
        {
            foreach (HeadOfficeListInfo child in this.List)
            {
                if (child.Equals(obj))
                    return true;
            }
            return false;
        }

        //standard list filter and read criteria information follows
        static public string ReportKey
        {
            get { return "HeadOfficeList"; }
        }
        static public string DetailedReportKey
        {
            get { return "HeadOfficeListDetailed"; }
        }
        static public RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.HeadOffice; }
        }
        public string LocaleKey
        {
            get { return "HeadOffice.Label.List"; }
        }
        public static Type ListRecordType
        {
            get { return typeof(HeadOfficeListInfo); }
        }
        //These properties return the name of the unique ID field
        static public string IDField
        {
            get { return "LT_O_HeadOffice"; }
        }
        static public string IDFieldDetailed
        {
            
            get { return IDField; } 
        }

#if (!SILVERLIGHT)
        static internal HeadOfficeList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return (HeadOfficeList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        /// <summary>
        /// ReadOnlyList of HeadOfficeList - CRITERIA IS IN XML FORMAT WITH PROPER COLUMN NAMES BASED ON CLASSES    
        /// </summary>
        /// <param name="xmlCriteria">XML format criteria</param>
        public static HeadOfficeList GetListByCriteria(string xmlCriteria)
        {
            return (HeadOfficeList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }
        /// <summary>
        /// List for use as lookup or as target of import operations
        /// </summary>
        /// <returns></returns>
        public static HeadOfficeList GetListForSingleItem(Guid HeadOfficeID)
        {
            List<Guid> t = new List<Guid>();
            t.Add(HeadOfficeID);
            return HeadOfficeList.GetListFromIDList(t);
        }

        /// <summary>
        /// Return a list formatted for the supplied ID list
        /// </summary>
        /// <param name="IDList">List of Guids to find</param>
        /// <returns></returns>
        public static HeadOfficeList GetListFromIDList(List<Guid> IDList)
        {
            if (IDList.Count == 0)
                return new HeadOfficeList();
            return (HeadOfficeList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        // GetEmptyList factory method.   
        public static HeadOfficeList GetEmptyList()
        {
            return new HeadOfficeList();
        }
#endif

#if (!SILVERLIGHT)
        //Data Access
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper cmd = null;
                if (crit.IDList != null)
                {
                    StringBuilder sb = new StringBuilder();
                    sb.Append(" AND (aHeadOffice.aID in (");
                    foreach (Guid id in crit.IDList)
                    {
                        sb.Append("'");
                        sb.Append("{");
                        sb.Append(id.ToString().ToUpperInvariant());
                        sb.Append("}");
                        sb.Append("',");
                    }
                    sb.Length = sb.Length - 1;
                    sb.Append(")) ");
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aHeadOffice.aID, aHeadOffice.aName, aHeadOffice.aModified,  aHeadOffice.AACTIVE, aHeadOffice.aUsesBanking,  aHeadOffice.aWebAddress,  aHeadOffice.aClientGroupID,  (SELECT TOP 1 aSBANK.aHoursBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS HOURSBAL, (SELECT TOP 1 aSBANK.aIncidentsBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS INCIDENTSBAL, (SELECT TOP 1 aSBANK.aCurrencyBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS CURRENCYBAL,  AHEADOFFICE.ACONTACT, AHEADOFFICE.AEMAIL, AHEADOFFICE.APHONE1, AHEADOFFICE.APHONE2, AHEADOFFICE.APHONE3, AHEADOFFICE.APHONE4, AHEADOFFICE.APHONE5,  aHeadOffice.AACCOUNTNUMBER,  aHeadOffice.aRegionID,  aRegion.aName AS aRegionName,  aClientGroup.aName AS aClientGroupName, AADDRESS.aDeliveryAddress,  AADDRESS.aCity, AADDRESS.aStateProv,  AADDRESS.aCountry, AADDRESS.aPostal,  AADDRESS.AADDRESSTYPE, AADDRESS.aLongitude,  AADDRESS.aLatitude,  aHeadOffice.aContractID,  aContract.aName AS aContractName, aHeadOffice.aContractExpires,  AADDRESS.aCountryCode FROM aHeadOffice aHeadOffice LEFT OUTER JOIN aContract ON aHeadOffice.aContractID = aContract.aID LEFT OUTER JOIN AADDRESS ON AADDRESS.aRootObjectID = aHeadOffice.aID LEFT OUTER JOIN aRegion ON aHeadOffice.aRegionID = aRegion.aID LEFT OUTER JOIN aClientGroup ON aHeadOffice.aClientGroupID = aClientGroup.aID WHERE  (AADDRESS.AADDRESSTYPE IS NULL OR AADDRESS.AADDRESSTYPE = 2) " + sb.ToString() + " ORDER BY AHEADOFFICE.ANAME ");
                }
                else
                {
                    //computed balance columns as subselects
                    string cb = " (SELECT TOP 1 aSBANK.aCurrencyBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) ";
                    string ib = " (SELECT TOP 1 aSBANK.aIncidentsBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) ";
                    string hb = " (SELECT TOP 1 aSBANK.aHoursBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) ";

                    string c = AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false);
                    //Patch any computed columns in the criteria with their subselect replacements
                    c = c.Replace("CURRENCYBAL", cb);
                    c = c.Replace("INCIDENTSBAL", ib);
                    c = c.Replace("HOURSBAL", hb);

                    string sOrder = AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
                    string sCmd = "SELECT ~MAXRECS~ aHeadOffice.aID, aHeadOffice.aName, aHeadOffice.aModified,  aHeadOffice.AACTIVE, aHeadOffice.aUsesBanking,  aHeadOffice.aWebAddress,  aHeadOffice.aClientGroupID,  (SELECT TOP 1 aSBANK.aHoursBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS HOURSBAL, (SELECT TOP 1 aSBANK.aIncidentsBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS INCIDENTSBAL, (SELECT TOP 1 aSBANK.aCurrencyBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS CURRENCYBAL,  AHEADOFFICE.ACONTACT, AHEADOFFICE.AEMAIL, AHEADOFFICE.APHONE1, AHEADOFFICE.APHONE2, AHEADOFFICE.APHONE3, AHEADOFFICE.APHONE4, AHEADOFFICE.APHONE5,  aHeadOffice.AACCOUNTNUMBER,  aHeadOffice.aRegionID,  aRegion.aName AS aRegionName,  aClientGroup.aName AS aClientGroupName, AADDRESS.aDeliveryAddress,  AADDRESS.aCity, AADDRESS.aStateProv,  AADDRESS.aCountry, AADDRESS.aPostal,  AADDRESS.AADDRESSTYPE, AADDRESS.aLongitude,  AADDRESS.aLatitude,  aHeadOffice.aContractID,  aContract.aName AS aContractName, aHeadOffice.aContractExpires,  AADDRESS.aCountryCode FROM aHeadOffice  LEFT OUTER JOIN aContract ON aHeadOffice.aContractID = aContract.aID LEFT OUTER JOIN AADDRESS ON AADDRESS.aRootObjectID = aHeadOffice.aID LEFT OUTER JOIN aRegion ON aHeadOffice.aRegionID = aRegion.aID LEFT OUTER JOIN aClientGroup ON aHeadOffice.aClientGroupID = aClientGroup.aID WHERE  (AADDRESS.AADDRESSTYPE IS NULL OR AADDRESS.AADDRESSTYPE = 2) \r\n " + c + " \r\n " + sOrder;
                    if (crit.MaxRecords > 0)
                        sCmd = sCmd.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                    else
                        sCmd = sCmd.Replace("~MAXRECS~", ""); //REMOVE TOKEN IF NOT USED
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(sCmd);
                }

                cmd.AddInParameter("@TRUE", DbType.Boolean, true);
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd)); while (dr.Read())
                {
                    HeadOfficeListInfo info = new HeadOfficeListInfo();
                    info.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aName"), RootObjectTypes.HeadOffice);
                    info.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
                    info.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    info.mContact = dr.GetString("ACONTACT");
                    info.mEmail = dr.GetString("AEMAIL");
                    info.mPhone1 = dr.GetString("APHONE1");
                    info.mPhone2 = dr.GetString("APHONE2");
                    info.mPhone3 = dr.GetString("APHONE3");
                    info.mPhone4 = dr.GetString("APHONE4");
                    info.mPhone5 = dr.GetString("APHONE5");
                    info.mAccountNumber = dr.GetString("AACCOUNTNUMBER");
                    info.mDeliveryAddress = dr.GetString("aDeliveryAddress");
                    info.mCity = dr.GetString("aCity");
                    info.mStateProv = dr.GetString("aStateProv");
                    info.mCountry = dr.GetString("aCountry");
                    info.mPostal = dr.GetString("aPostal");
                    info.mActive = dr.GetBoolean("AACTIVE");
                    info.mWebAddress = dr.GetString("aWebAddress");
                    info.mUsesBanking = dr.GetBoolean("aUsesBanking");
                    info.mContract = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);
                    info.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
                    info.mLatitude = Address.LatitudeToString(dr.GetDecimal("aLatitude"));
                    info.mLongitude = Address.LongitudeToString(dr.GetDecimal("aLongitude"));
                    info.mCountryCode = dr.GetString("aCountryCode");
                    info.mHoursBalance = dr.GetDecimal("HOURSBAL");
                    info.mIncidentsBalance = dr.GetDecimal("INCIDENTSBAL");
                    info.mCurrencyBalance = dr.GetDecimal("CURRENCYBAL");
                    InnerList.Add(info);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
#endif
        /// <summary>
        /// Inner ReadOnly class for use in binding and listing
        /// </summary>
        [Serializable()]
        public struct HeadOfficeListInfo
        {
            internal GridNameValueCellItem mHeadOffice;
            internal GridNameValueCellItem mClientGroup;
            internal GridNameValueCellItem mRegion;
            internal string mContact;
            internal string mEmail;
            internal string mPhone1;
            internal string mPhone2;
            internal string mPhone3;
            internal string mPhone4;
            internal string mPhone5;
            internal string mAccountNumber;
            internal string mDeliveryAddress;
            internal string mCity;
            internal string mStateProv;
            internal string mCountry;
            internal string mPostal;
            internal bool mActive;
            internal string mWebAddress;
            internal bool mUsesBanking;
            internal GridNameValueCellItem mContract;
            internal SmartDate mContractExpires;
            internal string mLatitude;
            internal string mLongitude;
            internal string mCountryCode;
            internal decimal mHoursBalance;
            internal decimal mIncidentsBalance;
            internal decimal mCurrencyBalance;
            [SqlColumnName("aHeadOffice.aName", "aHeadOffice.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.HeadOffice)]
            public GridNameValueCellItem LT_O_HeadOffice
            {
                get { return mHeadOffice; }
            }
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region
            {
                get { return mRegion; }
            }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_AccountNumber
            {
                get { return mAccountNumber; }
            }
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup
            {
                get { return mClientGroup; }
            }
            [Display(DisplayType.Text)]
            public string LT_Address_Label_DeliveryAddress
            {
                get { return mDeliveryAddress; }
            }
            [Display(DisplayType.Text)]
            public string LT_Address_Label_City
            {
                get { return mCity; }
            }
            [Display(DisplayType.Text)]
            public string LT_Address_Label_StateProv
            {
                get { return mStateProv; }
            }
            [Display(DisplayType.Text)]
            public string LT_Address_Label_Country
            {
                get { return mCountry; }
            }
            [Display(DisplayType.Text)]
            public string LT_Address_Label_Postal
            {
                get { return mPostal; }
            }
            [Display(DisplayType.TrueFalse)]
            public bool LT_HeadOffice_Label_Active
            {
                get { return mActive; }
            }
            [Display(DisplayType.URL_Web)]
            public string LT_HeadOffice_Label_WebAddress
            {
                get { return mWebAddress; }
            }
            [Display(DisplayType.TrueFalse)]
            public bool LT_HeadOffice_Label_UsesBanking
            {
                get { return mUsesBanking; }
            }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Contact
            {
                get { return mContact; }
            }
            [Display(DisplayType.URL_Email)]
            public string LT_HeadOffice_Label_Email
            {
                get { return mEmail; }
            }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Phone1
            {
                get { return mPhone1; }
            }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Phone2
            {
                get { return mPhone2; }
            }

            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Phone3
            {
                get { return mPhone3; }
            }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Phone4
            {
                get { return mPhone4; }
            }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Phone5
            {
                get { return mPhone5; }
            }
            [SqlColumnName("aContract.aName", "aHeadOffice.aContractID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Contract)]
            public GridNameValueCellItem LT_O_Contract
            {
                get { return mContract; }
            }
            [SqlColumnName("aHeadOffice.aContractExpires")]
            [Display(DisplayType.DateTime)]
            public object LT_HeadOffice_Label_ContractExpires
            {
                get { return mContractExpires.DBValue; }
            }
            [Display(DisplayType.GeoCoordinate)]
            public string LT_Address_Label_Latitude
            {
                get { return mLatitude; }
            }
            [Display(DisplayType.GeoCoordinate)]
            public string LT_Address_Label_Longitude
            {
                get { return mLongitude; }
            }
            [Display(DisplayType.Text)]
            public string LT_Address_Label_CountryCode
            {
                get { return mCountryCode; }
            }
            [SqlColumnName("HOURSBAL")]
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_ServiceBank_Label_HoursBalance
            {
                get { return mHoursBalance; }
            }
            [SqlColumnName("INCIDENTSBAL")]
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_ServiceBank_Label_IncidentsBalance
            {
                get { return mIncidentsBalance; }
            }
            [SqlColumnName("CURRENCYBAL")]
            [Display(DisplayType.Currency)]
            public decimal LT_ServiceBank_Label_CurrencyBalance
            {
                get { return mCurrencyBalance; }
            }
            //this equals method tells it what to compare when it looks for a particular list member
            public bool Equals(HeadOfficeListInfo obj)
            {
                return mHeadOffice.Value.Equals(obj.mHeadOffice.Value);
            }
        }
        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList; //instead of using ID for specific search better to send a big list of GUID as IN
            public string CriteriaXML; //list criteria
            public int MaxRecords;
            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }
    }
}
