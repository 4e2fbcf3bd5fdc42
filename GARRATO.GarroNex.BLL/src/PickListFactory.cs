/*
 * Builds the data behind selection lists. GetList turns a list key, an optional parameter after a
 * ':' in that key, and a search term into a map from record ID to display text, picking a data
 * source and filter per key. Keys it does not name fall through to a generic autocomplete lookup.
 * GetAddressList filters one stored address field's values by a case-insensitive substring.
 * GetItemName turns one ID back into display text for the same keys, so a value chosen from a list
 * can be shown again by name. No state is kept between calls apart from the shared empty-selection
 * text.
 */
using System;
using System.Collections.Generic;
using GARRATO.GarroNex.BLL;
using GARRATO.Data;


namespace GARRATO.GarroNex.BLL
{
    public sealed class PickListFactory
    {
        // i noticed jquery likes to do a remove on this goofy character if empty value in select list
        // so I added it as a pattern through callers to do nothing
        // so... don't change this here without syncing those code files
        public static string JQUICompliantEmptySelectionCharacter = "\u001B-";

        //********************************************************
        //GET LIST
        //********************************************************
        public static Dictionary<Guid, string> GetList(string searchTerm, string key, bool allowEmpty, bool activeOnly, bool regional)
        {
            // Decided once, up front. In each branch, true picks the unfiltered fetch and false
            // passes the term to the data layer; AyaBizUtils decides what counts as a fetch-all
            // term.
            bool bFetchAll = AyaBizUtils.IsFetchAllSearchTerm(searchTerm);
            //parse key might contain : for additional values we don't parse above
            string sKey = string.Empty;
            // A key such as "clientunits:" followed by a client ID yields key "clientunits" and
            // sKey holding the ID text. Only the first two parts are used. Without a colon, sKey
            // stays empty.
            if (key.Contains(":"))
            {
                var parts = key.Split(':');
                key = parts[0];
                sKey = parts[1];
            }



            Dictionary<Guid, string> retList = new Dictionary<Guid, string>();
            // Dictionary.Add throws on a repeated key, so once this entry is present no branch may
            // add Guid.Empty again, and every ID a source returns must be distinct.
            if (allowEmpty)
                retList.Add(Guid.Empty, JQUICompliantEmptySelectionCharacter);

            switch (key)
            {
                // Keeps administrators, non-schedulable and schedulable users and drops every
                // other type; activeOnly is not applied here.
                case "staff":
                    //All staff name
                    UserPickList apl = null;
                    if (bFetchAll)
                        apl = UserPickList.GetList(regional);
                    else
                        apl = UserPickList.GetList(searchTerm, regional);
                    foreach (UserPickList.UserPickListInfo i in apl)
                    {
                        if (i.Type == UserTypes.Administrator || i.Type == UserTypes.NonSchedulable || i.Type == UserTypes.Schedulable)
                            retList.Add(i.ID, i.Name);
                    }


                    break;
                // Only schedulable users are listed. With activeOnly set, inactive ones are
                // skipped; otherwise all schedulable users appear.
                case "techs":
                    //All tech names
                    UserPickList upl = null;
                    if (bFetchAll)
                        upl = UserPickList.GetList(regional);
                    else
                        upl = UserPickList.GetList(searchTerm, regional);
                    foreach (UserPickList.UserPickListInfo i in upl)
                    {
                        if (i.Type == UserTypes.Schedulable)
                        {
                            if (!activeOnly || i.Active)
                                retList.Add(i.ID, i.Name);
                        }
                    }
                        



                    break;
                // Every user type except Utility is listed, and activeOnly has no effect on this
                // key.
                case "user":
                    //All user name
                    UserPickList aupl = null;
                    if (bFetchAll)
                        aupl = UserPickList.GetList(regional);
                    else
                        aupl = UserPickList.GetList(searchTerm, regional);
                    foreach (UserPickList.UserPickListInfo i in aupl)
                    {
                        if (i.Type != UserTypes.Utility)
                        { 
                                retList.Add(i.ID, i.Name);
                        }
                    }


                    break;
                case "servicetemplate":
                    //Service template
                    TemplatePickList tpl = null;
                    if (bFetchAll)
                        tpl = TemplatePickList.GetList(WorkorderTypes.TemplateService, true);
                    else
                        tpl = TemplatePickList.GetList(searchTerm, WorkorderTypes.TemplateService, true);
                    foreach (TemplatePickList.TemplatePickListInfo i in tpl)
                    {
                        // Skipping empty IDs keeps a template row from colliding with the
                        // Guid.Empty selection entry added when allowEmpty is true.
                        if (i.ID != Guid.Empty)
                            retList.Add(i.ID, i.Description);
                    }
                    break;
                // Needs sKey to hold a client ID; Guid.Parse throws FormatException when it is
                // empty or malformed, for example when the key had no colon.
                case "clientunits":
                    //Units for a given client
                    UnitPickList upal = null;
                    if (bFetchAll)
                        upal = UnitPickList.GetListByClient(Guid.Parse(sKey));
                    else
                        upal = UnitPickList.GetListByClient(searchTerm, Guid.Parse(sKey));
                    foreach (UnitPickList.UnitPickListInfo i in upal)
                    {
                        if (!activeOnly || i.Active)
                            retList.Add(i.ID, i.UnitName());
                    }
                    break;
                // Has no search-term variant, so the whole list for the head office in sKey is
                // returned whatever the term is.
                case "headofficeunits":
                    //Units for a given head office(cluster)
                    foreach (HeadOfficeUnitPickList.HeadOfficeUnitPickListInfo i in HeadOfficeUnitPickList.GetListByHeadOffice(Guid.Parse(sKey)))
                    {
                        if (!activeOnly || i.Active)
                            retList.Add(i.ID, i.UnitName());
                    }
                    break;
                // Same as the head office units branch: the term is ignored and sKey must parse as
                // a head office ID.
                case "headofficeclients":
                    //Clients for a given head office(cluster)
                    foreach (ClientPickList.ClientPickListInfo i in ClientPickList.GetListForHeadOffice(Guid.Parse(sKey)))
                    {
                        if (!activeOnly || i.Active)
                            retList.Add(i.ID, i.Name);
                    }
                    break;
                // Four combinations: with no sKey, all units, filtered or not by the term; with
                // sKey, only that client's units. activeOnly is not applied.
                case "allunits":
                    //All units optionally restricted to client
                    UnitPickList upau = null;
                    if (string.IsNullOrWhiteSpace(sKey))
                    {
                        if (bFetchAll)
                            upau = UnitPickList.GetListOfAll();
                        else
                            upau = UnitPickList.GetListOfAll(searchTerm);
                    }
                    else
                    {
                        if (bFetchAll)
                            upau = UnitPickList.GetListOfAll(Guid.Parse(sKey));
                        else
                            upau = UnitPickList.GetListOfAll(searchTerm, Guid.Parse(sKey));
                    }
                    foreach (UnitPickList.UnitPickListInfo i in upau)
                    {
                        retList.Add(i.ID, i.UnitName());
                    }
                    break;
                // Reads the rates allowed for the workorder ID in sKey and keeps only the Service
                // type ones that are flagged Selectable.
                case "woservicerates":
                    //rates allowable for a given WO, only service type rates
                    //this handles having an expiration date per contract
                    RatePickList rpl = null;
                    if (bFetchAll)
                        rpl = RatePickList.GetListForWorkorder(Guid.Parse(sKey));
                    else
                        rpl = RatePickList.GetListForWorkorder(searchTerm, Guid.Parse(sKey));
                    foreach (RatePickList.RatePickListInfo i in rpl)
                    {
                        if (i.RateType == RateTypes.Service)
                            if (i.Selectable)
                                retList.Add(i.ID, i.Name);
                    }
                    break;
                // Same source as woservicerates, but keeps only the Travel type rates that are
                // flagged Selectable; the two keys split one workorder's selectable rates by type.
                case "wotravelrates":
                    //rates allowable for a given WO , only travel type rates
                    //this handles having an expiration date per contract 
                    RatePickList arpl = null;
                    if (bFetchAll)
                        arpl = RatePickList.GetListForWorkorder(Guid.Parse(sKey));
                    else
                        arpl = RatePickList.GetListForWorkorder(searchTerm, Guid.Parse(sKey));
                    foreach (RatePickList.RatePickListInfo i in arpl)
                    {
                        if (i.RateType == RateTypes.Travel)
                            if (i.Selectable)
                                retList.Add(i.ID, i.Name);
                    }
                    break;
                case "rates":
                    //all rates
                    RatePickList rrpl = null;
                    if (bFetchAll)
                        rrpl = RatePickList.GetList(false);
                    else
                        rrpl = RatePickList.GetList(searchTerm, false);
                    foreach (RatePickList.RatePickListInfo i in rrpl)
                    {
                        retList.Add(i.ID, i.Name);
                    }
                    break;
                // Uses the global default display format, the same one GetItemName uses for
                // "parts", so a chosen part shows the same text in both places.
                case "parts":
                    //part guid with name part info
                    //set the viewer to whatever is user or global default
                    PartDisplayFormats pdp = AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat;
                    PartPickList apal = null;
                    if (bFetchAll)
                        apal = PartPickList.GetAllParts();
                    else
                        apal = PartPickList.GetAllParts(searchTerm);
                    foreach (PartPickList.PartPickListInfo i in apal)
                    {
                        if (!activeOnly || i.Active)
                            retList.Add(i.ID, i.DisplayName(pdp));
                    }
                    break;
                // An item counts as available when it is active and its WorkorderItemLoanID is
                // empty; the text is name, a space, then serial. The Active test applies even when
                // activeOnly is false.
                case "availableloanitems":
                    //return all loan items that are avail in the system with name serial and

                    LoanItemPickList lpl = null;
                    if (bFetchAll)
                        lpl = LoanItemPickList.GetList(false);
                    else
                        lpl = LoanItemPickList.GetList(searchTerm);
                    foreach (LoanItemPickList.LoanItemPickListInfo i in lpl)
                    {
                        if (i.Active && i.WorkorderItemLoanID == Guid.Empty)
                            retList.Add(i.ID, i.Name + " " + i.Serial);
                    }
                    break;
                // Throws NotSupportedException for any term that is not fetch-all, so callers must
                // request the full list. Active vendors are split by type: this key lists every
                // non-shipper and sentviavendor lists only shippers.
                case "senttovendor":
                    //vendor list
                    if (!bFetchAll)
                        throw new NotSupportedException("PickListFactory: senttovendor list does not support search terms");
                    VendorPickList vpl = VendorPickList.GetList();
                    foreach (VendorPickList.VendorPickListInfo i in vpl)
                    {
                        if (i.Active && i.VendorType != VendorTypes.Shipper)
                            retList.Add(i.ID, i.Name);
                    }
                    break;
                case "sentviavendor":
                    //vendor list
                    if (!bFetchAll)
                        throw new NotSupportedException("PickListFactory: sentviavendor list does not support search terms");
                    VendorPickList apvpl = VendorPickList.GetList();
                    foreach (VendorPickList.VendorPickListInfo i in apvpl)
                    {
                        if (i.Active && i.VendorType == VendorTypes.Shipper)
                            retList.Add(i.ID, i.Name);
                    }
                    break;

                // Unknown keys are not rejected here. The key, term, activeOnly and regional flags
                // go to the generic autocomplete source, which decides what the key means.
                default:
                    //KEY LIST for everything else, using the generic view and sproc 
                    PickListAutoComplete o = PickListAutoComplete.GetList(searchTerm, key, activeOnly, regional);
                    foreach (PickListAutoComplete.PickListAutoCompleteInfo i in o)
                    {
                        retList.Add(i.ID, i.Name);
                    }
                    break;
            }

            return retList;
        }//end GetItemList

        //*************************************************
        //GET ADDRESS LIST
        //*************************************************
        public static Dictionary<string, string> GetAddressList(string searchTerm, string key)
        {
            // Both sides are lowercased with the invariant culture, so "tor" matches "Toronto". An
            // empty term matches every name, because Contains("") is true.
            string sTerm = searchTerm.ToLowerInvariant();

            Dictionary<string, string> retList = new Dictionary<string, string>();
            AddressFieldPickList.AddressField listType;
            // The match is exact and case-sensitive, so "city" is rejected. Any other key throws
            // ArgumentOutOfRangeException before the database is read.
            switch (key)
            {
                case "City":
                    {
                        listType = AddressFieldPickList.AddressField.City;
                        break;
                    }
                case "Postal":
                    {
                        listType = AddressFieldPickList.AddressField.Postal;
                        break;
                    }
                case "State":
                    {
                        listType = AddressFieldPickList.AddressField.State;
                        break;
                    }
                case "Country":
                    {
                        listType = AddressFieldPickList.AddressField.Country;
                        break;
                    }
                default:
                    {
                        throw new ArgumentOutOfRangeException("PickListFactory->GetAddressList: \"" + key + "\" is not a valid address list type");
                    }
            }

            AddressFieldPickList apl = AddressFieldPickList.GetList(listType);
            foreach (AddressFieldPickList.AddressFieldPickListInfo o in apl)
            {
                // The name is both key and value, so the list must not hold the same name twice,
                // or Add throws.
                if (o.Name.ToLowerInvariant().Contains(sTerm))
                    retList.Add(o.Name, o.Name);
            }

            return retList;
        }

        //********************************************************
        //GET ITEM NAME
        //********************************************************
        public static string GetItemName(Guid id, string key)
        {
            // An empty ID gets "-" without a lookup, so a blank selection shows a dash.
            if(id==Guid.Empty)
                return "-";
            
            
            //if it has a sneaky extra colon part, get just the part to the left of the colon as the key before doing anything else
            if (key.Contains(":"))
                key = key.Split(':')[0];

            
            TypeAndID tid = null;
            // Several list keys map to one record type; for example user, techs and staff all
            // resolve to User, because they only differ in how GetList filters.
            switch (key)
            {
                case "user":
                    //All user name
                case "techs":
                    //All tech names
                case "staff":
                    //All staff names
                    tid = new TypeAndID(RootObjectTypes.User, id);
                    break;
                case "headofficeclients":
                    //only used in combination with head office key to get name for display
                    //All in head office(cluster)
                case "client":
                    //All client name
                    tid = new TypeAndID(RootObjectTypes.Client, id);
                    break;
                case "region":
                    tid = new TypeAndID(RootObjectTypes.Region, id);
                    break;
                case "dispatchzone":
                    tid = new TypeAndID(RootObjectTypes.DispatchZone, id);
                    break;
                case "clientgroup":
                    tid = new TypeAndID(RootObjectTypes.ClientGroup, id);
                    break;
                case "servicetemplate":
                    //Service template
                    tid = new TypeAndID(RootObjectTypes.WorkorderServiceTemplate, id);
                    break;
                case "headoffice":
                    //head offices(clusters)
                    tid = new TypeAndID(RootObjectTypes.HeadOffice, id);
                    break;
                case "contract":
                    //Contracts
                    tid = new TypeAndID(RootObjectTypes.Contract, id);
                    break;
                case "workorderstatus":
                    //WorkorderStatus
                    tid = new TypeAndID(RootObjectTypes.WorkorderStatus, id);
                    break;
                case "clientunits":
                    //Units for a given client
                case "headofficeunits":
                    //Units for a given head office(cluster)
                case "allunits":
                    //All units optionally restricted to client
                    tid = new TypeAndID(RootObjectTypes.Unit, id);
                    break;
                case "unitmodel":
                    tid = new TypeAndID(RootObjectTypes.UnitModel, id);
                    break;
                case "unitmodelcategory":
                    tid = new TypeAndID(RootObjectTypes.UnitModelCategory, id);
                    break;
                case "vendor":
                    //All vendor name
                case "senttovendor":
                    //listing of vendors
                case "sentviavendor":
                    //listing of vendors
                    tid = new TypeAndID(RootObjectTypes.Vendor, id);
                    break;
                case "partwarehouse":
                    //Parts warehouse
                    tid = new TypeAndID(RootObjectTypes.PartWarehouse, id);
                    break;
                case "project":
                    //Projects
                    tid = new TypeAndID(RootObjectTypes.Project, id);
                    break;
                case "workordercategory":
                    //Workorder category
                    tid = new TypeAndID(RootObjectTypes.WorkorderCategory, id);
                    break;
                case "workorderitemtype":
                    //Workorder item type
                    tid = new TypeAndID(RootObjectTypes.WorkorderItemType, id);
                    break;
                case "rates":
                    //all rates
                case "wotravelrates":
                    //only travel type rates
                case "woservicerates":
                    // only service type rates
                    tid = new TypeAndID(RootObjectTypes.Rate, id);
                    break;
                case "priority":
                    tid = new TypeAndID(RootObjectTypes.Priority, id);
                    break;
                case "unitservicetype":
                    tid = new TypeAndID(RootObjectTypes.UnitServiceType, id);
                    break;
                case "taxcode":
                    //Tax Codes
                    tid = new TypeAndID(RootObjectTypes.TaxCode, id);
                    break;
                // Parts skip NameFetcher and take the first entry of GetOnePart's result, so the
                // lookup must find the part. The format matches the one the "parts" branch of
                // GetList uses.
                case "parts":
                    //Parts list
                    //uses the global default part display format so pickers aren't affected by the current view settings
                    return PartPickList.GetOnePart(id)[0].DisplayName(AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat);
                case "availableloanitems":
                    tid = new TypeAndID(RootObjectTypes.LoanItem, id);
                    break;
                // Unlike GetList, there is no generic fallback here: any key not listed throws
                // KeyNotFoundException.
                default:
                    throw new KeyNotFoundException("GARRATO.GarroNex.BLL.PickListFactory->GetItemName: they key specified [" + key + "] is not recognized by this method");
            }

            
            // The record type and ID chosen above select the name; the collected cases all reach
            // this line with tid set.
            return NameFetcher.GetItem(tid, true).RecordName;

        }

    }//end Pick List class

}
