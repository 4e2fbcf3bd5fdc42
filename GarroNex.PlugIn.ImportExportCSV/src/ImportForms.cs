// The eleven import dialogs that ImportExportCSV.cs opens (missing from the shipped sources).
// Duplicates are skipped unless the licensed duplicate options (Util.Options) name fields to overwrite.
using System;
using System.Collections.Generic;
using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.ImportExportCSV
{
    /// <summary>
    /// Imports clients matched by name: a new name creates a client, and a known name is either
    /// skipped or has the option-chosen fields overwritten.
    /// </summary>
    internal class ImportClient : ImportForm
    {
        public ImportClient() : base("clients", typeof(FHClient)) { }

        /// <summary>
        /// Read yields each parsed CSV row with its file line number as the key, and Row runs the
        /// per-row delegate, so one failing row ends only its own delegate and the loop moves on.
        /// </summary>
        protected override void Import(string file, ImportLog log)
        {
            // If the options were never loaded, default options are used here; UpdateDuplicates
            // also returns false when Util.Options is null, so duplicates are then always skipped.
            IECSVData o = Util.Options ?? new IECSVData();
            foreach (KeyValuePair<int, FHClient> kv in Read<FHClient>(file, log))
            {
                // The line number is kept so every log entry for this row points back to its place
                // in the file.
                int line = kv.Key;
                FHClient r = kv.Value;
                Row(line, log, delegate
                {
                    // The name is the duplicate key, so a row without one cannot be matched or
                    // created and is logged as an error.
                    if (!Util.Has(r.Name))
                    {
                        log.Error(line, "Name is empty");
                        return;
                    }
                    Client c;
                    // Existence is checked by name alone, so two rows with the same name in one
                    // file give one add and then one update or skip.
                    bool isNew = !Client.Exists(Guid.Empty, r.Name);
                    // Three outcomes: a new client, the stored client loaded by its looked-up ID
                    // when duplicate updates are allowed, or a skip. Updates need licensed mode,
                    // loaded options and the ClientUpdate flag.
                    if (isNew)
                        c = Client.NewItem();
                    else if (Util.UpdateDuplicates(o.ClientUpdate))
                        c = Client.GetItemNoMRU(GuidFetcher.GetItem("ACLIENT", "ANAME", r.Name));
                    else
                    {
                        log.Skip(line, r.Name);
                        return;
                    }
                    // The name is written only on create; an updated client keeps its stored name,
                    // which already equals the row's name. Names longer than 255 characters are
                    // cut to 255.
                    if (isNew) c.Name = Util.Truncate(255, r.Name);
                    // Each field group is copied when the client is new, or when its own option is
                    // set for a duplicate. An unchecked option leaves that stored value untouched
                    // even if the row has a value.
                    if (isNew || o.ClientPostalAddress)
                    {
                        c.MailToAddress.DeliveryAddress = r.MailAddress;
                        c.MailToAddress.City = r.MailCity;
                        c.MailToAddress.StateProv = r.MailStateProvince;
                        c.MailToAddress.Country = r.MailCountry;
                        c.MailToAddress.Postal = r.MailPostal;
                    }
                    if (isNew || o.ClientPhysicalAddress)
                    {
                        c.GoToAddress.DeliveryAddress = r.DeliveryAddress;
                        c.GoToAddress.City = r.DeliveryCity;
                        c.GoToAddress.StateProv = r.DeliveryStateProvince;
                        c.GoToAddress.Country = r.DeliveryCountry;
                        c.GoToAddress.Postal = r.DeliveryPostal;
                    }
                    if (isNew || o.ClientContact) c.Contact = r.Contact;
                    if (isNew || o.ClientContactNotes) c.ContactNotes = r.ContactNotes;
                    if (isNew || o.ClientPhoneNumbers)
                    {
                        c.Phone1 = r.Phone1;
                        c.Phone2 = r.Phone2;
                        c.Phone3 = r.Phone3;
                        c.Phone4 = r.Phone4;
                        c.Phone5 = r.Phone5;
                    }
                    if (isNew || o.ClientEmail) c.Email = r.EmailAddress;
                    if (isNew || o.ClientAccountNumber) c.AccountNumber = r.AccountNumber;
                    if (isNew || o.ClientWebSite) c.WebAddress = r.WebSite;
                    if (isNew || o.ClientNotes) c.Notes = r.GeneralNotes;
                    if (isNew || o.ClientTechNotes) c.TechNotes = r.TechNotes;
                    if (isNew || o.ClientPopupNotes) c.PopUpNotes = r.PopupNotes;
                    // Client group, dispatch zone and region are looked up only when their column
                    // has text, so a blank column never clears the stored link.
                    if ((isNew || o.ClientGroup) && Util.Has(r.ClientGroup))
                        c.ClientGroupID = Lookup(r.ClientGroup, "Client group", ClientGroup.GetIDFromName, line, log);
                    if ((isNew || o.ClientDispatchZone) && Util.Has(r.DispatchZone))
                        c.DispatchZoneID = Lookup(r.DispatchZone, "Dispatch zone", n => GuidFetcher.GetItem("ADISPATCHZONE", "ANAME", n), line, log);
                    if ((isNew || o.ClientRegion) && Util.Has(r.Region))
                    {
                        Guid rid = Lookup(r.Region, "Region", GARRATO.GarroNex.BLL.Region.GetIDFromName, line, log);
                        // An empty region ID keeps the current region instead of writing
                        // Guid.Empty over it.
                        if (rid != Guid.Empty) c.RegionID = rid;
                    }
                    // Business rules are checked before saving, and the broken rules are logged
                    // with the client name so the row can be found and corrected.
                    if (!c.IsValid)
                    {
                        log.Error(line, r.Name + ": " + c.GetBrokenRulesString());
                        return;
                    }
                    c.Save();
                    // The log tells created records from overwritten duplicates.
                    if (isNew) log.Add(line, r.Name); else log.Update(line, r.Name);
                });
            }
        }
    }

    /// <summary>
    /// Imports parts matched by part number, following the same new, update or skip choice as the
    /// client import.
    /// </summary>
    internal class ImportPart : ImportForm
    {
        public ImportPart() : base("parts", typeof(FHPart)) { }

        protected override void Import(string file, ImportLog log)
        {
            IECSVData o = Util.Options ?? new IECSVData();
            foreach (KeyValuePair<int, FHPart> kv in Read<FHPart>(file, log))
            {
                int line = kv.Key;
                FHPart r = kv.Value;
                Row(line, log, delegate
                {
                    if (!Util.Has(r.Number))
                    {
                        log.Error(line, "Number is empty");
                        return;
                    }
                    Part p;
                    bool isNew = !Part.Exists(Guid.Empty, r.Number);
                    // Duplicates are reloaded through the ID found for the part number and need
                    // licensed mode plus the PartUpdate option.
                    if (isNew)
                        p = Part.NewItem();
                    else if (Util.UpdateDuplicates(o.PartUpdate))
                        p = Part.GetItemMRU(Part.GetIDFromPartNumber(r.Number), false);
                    else
                    {
                        log.Skip(line, r.Number);
                        return;
                    }
                    // The part number is the match key and is written only on create, cut to 255
                    // characters.
                    if (isNew) p.PartNumber = Util.Truncate(255, r.Number);
                    if (isNew || o.PartName) p.Name = Util.Truncate(255, r.Name);
                    // Unlike the client import, these look-ups run even for an empty column, and
                    // their result is assigned as returned.
                    if (isNew || o.PartUnitOfMeasureID)
                        p.UnitOfMeasureID = Lookup(r.UnitOfMeasure, "Unit of measure", UnitOfMeasure.GetIDFromName, line, log);
                    // ToDecimal turns blank into 0, tries the current culture first and then the
                    // invariant culture, and throws FormatException otherwise; "12.50" parses even
                    // where the decimal separator is a comma. The throw ends the delegate before
                    // Save.
                    if (isNew || o.PartCost) p.Cost = Util.ToDecimal(r.Cost);
                    if (isNew || o.PartRetail) p.Retail = Util.ToDecimal(r.Retail);
                    if (isNew || o.PartCategoryID)
                        p.PartCategoryID = Lookup(r.Category, "Part category", PartCategory.GetIDFromName, line, log);
                    if (isNew || o.PartUPC) p.UPC = r.UPC;
                    // Only "1", "true", "yes", "y" or "x" (any case, trimmed) count as true; every
                    // other text, including blank, gives false.
                    if (isNew || o.PartTrackSerialNumber) p.TrackSerialNumber = Util.ToBool(r.TrackSerialNumber);
                    if (isNew || o.PartWholesaler)
                    {
                        // The wholesaler, alternative wholesaler and manufacturer are all resolved
                        // against vendors, and each vendor number is copied together with its
                        // vendor.
                        p.WholesalerID = Lookup(r.WholeSaler, "Wholesaler", Vendor.GetIDFromName, line, log);
                        p.WholesalerNumber = r.WholeSalerNumber;
                    }
                    if (isNew || o.PartAlternativeWholesaler)
                    {
                        p.AlternativeWholesalerID = Lookup(r.AlternativeWholeSaler, "Alternative wholesaler", Vendor.GetIDFromName, line, log);
                        p.AlternativeWholesalerNumber = r.AlternativeWholeSalerNumber;
                    }
                    if (isNew || o.PartManufacturer)
                    {
                        p.ManufacturerID = Lookup(r.Manufacturer, "Manufacturer", Vendor.GetIDFromName, line, log);
                        p.ManufacturerNumber = r.ManufacturerNumber;
                    }
                    if (isNew || o.PartNotes) p.Notes = r.Notes;
                    if (!p.IsValid)
                    {
                        log.Error(line, r.Number + ": " + p.GetBrokenRulesString());
                        return;
                    }
                    p.Save();
                    if (isNew) log.Add(line, r.Number); else log.Update(line, r.Number);
                });
            }
        }
    }

    /// <summary>
    /// Imports units matched by serial number. Each unit must belong to a client that already
    /// exists.
    /// </summary>
    internal class ImportUnit : ImportForm
    {
        public ImportUnit() : base("units", typeof(FHUnit)) { }

        /// <summary>
        /// Resolves a unit model by model number first, then by name. A value matching one model's
        /// number wins over a different model whose name is that same text.
        /// </summary>
        private static Guid UnitModelID(string s)
        {
            Guid id = GuidFetcher.GetItem("AUNITMODEL", "AMODELNUMBER", s);
            if (id == Guid.Empty) id = GuidFetcher.GetItem("AUNITMODEL", "ANAME", s);
            return id;
        }

        protected override void Import(string file, ImportLog log)
        {
            IECSVData o = Util.Options ?? new IECSVData();
            foreach (KeyValuePair<int, FHUnit> kv in Read<FHUnit>(file, log))
            {
                int line = kv.Key;
                FHUnit r = kv.Value;
                Row(line, log, delegate
                {
                    if (!Util.Has(r.Serial))
                    {
                        log.Error(line, "Serial is empty");
                        return;
                    }
                    // The client is checked and resolved before the duplicate test, so a row with
                    // a missing or unknown client fails even when the serial already exists.
                    if (!Util.Has(r.Client))
                    {
                        log.Error(line, r.Serial + ": Client is empty");
                        return;
                    }
                    Guid clientID = GuidFetcher.GetItem("ACLIENT", "ANAME", r.Client);
                    if (clientID == Guid.Empty)
                    {
                        log.Error(line, r.Serial + ": client \"" + r.Client + "\" not found");
                        return;
                    }
                    Unit u;
                    // The serial is the duplicate key, and duplicates are reloaded through the ID
                    // found for that serial.
                    bool isNew = !Unit.Exists(Guid.Empty, r.Serial);
                    if (isNew)
                        u = Unit.NewItem();
                    else if (Util.UpdateDuplicates(o.UnitUpdate))
                        u = Unit.GetItemMRU(GuidFetcher.GetItem("AUNIT", "ASERIAL", r.Serial), false);
                    else
                    {
                        log.Skip(line, r.Serial);
                        return;
                    }
                    if (isNew) u.Serial = Util.Truncate(255, r.Serial);
                    // The client ID resolved above is reused, so a duplicate moves to that client
                    // only when UnitClientID is chosen.
                    if (isNew || o.UnitClientID) u.ClientID = clientID;
                    if (isNew || o.UnitModelID)
                        u.UnitModelID = Lookup(r.UnitModel, "Unit model", UnitModelID, line, log);
                    // Null text columns are stored as empty strings for notes, receipt and
                    // description.
                    if (isNew || o.UnitNotes) u.Notes = r.Notes ?? "";
                    if (isNew || o.UnitPurchasedFromVendor)
                        u.PurchasedFromID = Lookup(r.PurchasedFromVendor, "Vendor", Vendor.GetIDFromName, line, log);
                    if (isNew || o.UnitReceipt) u.Receipt = r.SalesReceiptNumber ?? "";
                    // A blank date is ignored. An unparsable date is logged as a warning and the
                    // row still saves, so a duplicate keeps its old date.
                    if ((isNew || o.UnitPurchasedDate) && Util.Has(r.PurchasedDate))
                    {
                        DateTime d;
                        if (DateTime.TryParse(r.PurchasedDate, out d))
                            u.PurchasedDate = d;
                        else
                            log.Warn(line, "purchased date \"" + r.PurchasedDate + "\" is not a date, left empty");
                    }
                    if (isNew || o.UnitDescription) u.Description = r.Description ?? "";
                    if (isNew || o.UnitMetered) u.Metered = Util.ToBool(r.Metered);
                    if ((isNew || o.UnitWarrantyLength) && Util.Has(r.WarrantyLength))
                    {
                        int months;
                        // A valid whole number such as "12" sets a 12-month warranty and turns on
                        // OverrideModelWarranty. Text such as "one year" only warns and changes
                        // neither value.
                        if (int.TryParse(r.WarrantyLength, out months))
                        {
                            u.OverrideModelWarranty = true;
                            u.WarrantyLength = months;
                        }
                        else
                            log.Warn(line, "warranty length \"" + r.WarrantyLength + "\" is not a number, left empty");
                    }
                    if (!u.IsValid)
                    {
                        log.Error(line, r.Serial + ": " + u.GetBrokenRulesString());
                        return;
                    }
                    u.Save();
                    if (isNew) log.Add(line, r.Serial); else log.Update(line, r.Serial);
                });
            }
        }
    }

    /// <summary>
    /// Imports rates matched by name. Rates are edited inside the loaded Rates collection, and the
    /// whole collection is saved.
    /// </summary>
    internal class ImportRate : ImportForm
    {
        public ImportRate() : base("rates", typeof(FHRate)) { }

        protected override void Import(string file, ImportLog log)
        {
            IECSVData o = Util.Options ?? new IECSVData();
            foreach (KeyValuePair<int, FHRate> kv in Read<FHRate>(file, log))
            {
                int line = kv.Key;
                FHRate r = kv.Value;
                Row(line, log, delegate
                {
                    if (!Util.Has(r.Name))
                    {
                        log.Error(line, "Name is empty");
                        return;
                    }
                    // The collection is loaded fresh for each row, so a rate added to it and then
                    // rejected by a later check is dropped with that copy.
                    Rates rates = Rates.GetItems(false);
                    Rate rate;
                    bool isNew = !Rate.Exists(Guid.Empty, r.Name);
                    // A duplicate is updated only if the collection indexer also finds it by name;
                    // otherwise the row is skipped even when updates are allowed.
                    if (isNew)
                        rate = rates.Add();
                    else if (Util.UpdateDuplicates(o.RateUpdate) && rates[r.Name] != null)
                        rate = rates[r.Name];
                    else
                    {
                        log.Skip(line, r.Name);
                        return;
                    }
                    if (isNew) rate.Name = Util.Truncate(255, r.Name);
                    if (isNew || o.RateDescription) rate.Description = Util.Truncate(255, r.Description);
                    if (isNew || o.RateAccountNumber) rate.AccountNumber = r.AccountNumber ?? "";
                    if (isNew || o.RateCost) rate.Cost = Util.ToDecimal(r.Cost);
                    if (isNew || o.RateCharge) rate.Charge = Util.ToDecimal(r.Charge);
                    if (isNew || o.RateContractRate) rate.ContractRate = Util.ToBool(r.ContractRate);
                    // A blank type defaults to Service. Parsing ignores case, so "travel" gives
                    // Travel. Any unparsable type fails the whole row before saving.
                    if (isNew || o.RateType)
                    {
                        RateTypes t = RateTypes.Service;
                        if (Util.Has(r.RateType) && !Enum.TryParse<RateTypes>(r.RateType, true, out t))
                        {
                            log.Error(line, r.Name + ": rate type \"" + r.RateType + "\" is not Service or Travel");
                            return;
                        }
                        rate.RateType = t;
                    }
                    if (isNew || o.RateUnitChargeDescription)
                        rate.RateUnitChargeDescriptionID = Lookup(r.UnitChargeDescription, "Unit charge description", RateUnitChargeDescription.GetIDFromName, line, log);
                    if (isNew || o.RateClientGroup)
                        rate.ClientGroupID = Lookup(r.ClientGroup, "Client group", ClientGroup.GetIDFromName, line, log);
                    // As with clients, a region is looked up only when given, and an empty result
                    // keeps the current region.
                    if ((isNew || o.RateRegion) && Util.Has(r.Region))
                    {
                        Guid rid = Lookup(r.Region, "Region", GARRATO.GarroNex.BLL.Region.GetIDFromName, line, log);
                        if (rid != Guid.Empty) rate.RegionID = rid;
                    }
                    if (!rate.IsValid)
                    {
                        log.Error(line, r.Name + ": " + rate.GetBrokenRulesString());
                        return;
                    }
                    // Saving the collection persists the added or changed rate.
                    rates.Save();
                    if (isNew) log.Add(line, r.Name); else log.Update(line, r.Name);
                });
            }
        }
    }

    /// <summary>
    /// The pick-list imports below all hand ImportNamedList the same five things: the collection
    /// loader, how to add an item, the name used to match it, and how to copy a row into it.
    /// </summary>
    internal class ImportAssembly : ImportForm
    {
        public ImportAssembly() : base("part assemblies", typeof(FHNameDescription)) { }

        protected override void Import(string file, ImportLog log)
        {
            // Part assemblies copy both name and description, each cut to 255 characters.
            ImportNamedList<PartAssemblies, PartAssembly>(file, log, PartAssemblies.GetItems, c => c.Add(), i => i.Name,
                (i, r) => { i.Name = Util.Truncate(255, r.Name); i.Description = Util.Truncate(255, r.Description); });
        }
    }

    internal class ImportPartCategory : ImportForm
    {
        public ImportPartCategory() : base("part categories", typeof(FHNameDescription)) { }

        protected override void Import(string file, ImportLog log)
        {
            // Part categories copy only the name; any description column in the file is read but
            // not used.
            ImportNamedList<PartCategories, PartCategory>(file, log, PartCategories.GetItems, c => c.Add(), i => i.Name,
                (i, r) => { i.Name = Util.Truncate(255, r.Name); });
        }
    }

    internal class ImportPriority : ImportForm
    {
        public ImportPriority() : base("priorities", typeof(FHNameDescription)) { }

        protected override void Import(string file, ImportLog log)
        {
            // Priorities copy only the name, like part categories.
            ImportNamedList<Priorities, Priority>(file, log, Priorities.GetItems, c => c.Add(), i => i.Name,
                (i, r) => { i.Name = Util.Truncate(255, r.Name); });
        }
    }

    internal class ImportUnitServiceType : ImportForm
    {
        public ImportUnitServiceType() : base("unit service types", typeof(FHNameDescription)) { }

        protected override void Import(string file, ImportLog log)
        {
            // Unit service types copy name and description, each cut to 255 characters; null text
            // becomes an empty string through Truncate.
            ImportNamedList<UnitServiceTypes, UnitServiceType>(file, log, UnitServiceTypes.GetItems, c => c.Add(), i => i.Name,
                (i, r) => { i.Name = Util.Truncate(255, r.Name); i.Description = Util.Truncate(255, r.Description); });
        }
    }

    internal class ImportWorkorderStatus : ImportForm
    {
        public ImportWorkorderStatus() : base("workorder statuses", typeof(FHNameDescription)) { }

        protected override void Import(string file, ImportLog log)
        {
            // Workorder statuses copy name and description, each cut to 255 characters.
            ImportNamedList<WorkorderStatuses, WorkorderStatus>(file, log, WorkorderStatuses.GetItems, c => c.Add(), i => i.Name,
                (i, r) => { i.Name = Util.Truncate(255, r.Name); i.Description = Util.Truncate(255, r.Description); });
        }
    }

    internal class ImportWorkorderCategory : ImportForm
    {
        public ImportWorkorderCategory() : base("workorder categories", typeof(FHNameDescription)) { }

        protected override void Import(string file, ImportLog log)
        {
            // Workorder categories copy name and description, each cut to 255 characters.
            ImportNamedList<WorkorderCategories, WorkorderCategory>(file, log, WorkorderCategories.GetItems, c => c.Add(), i => i.Name,
                (i, r) => { i.Name = Util.Truncate(255, r.Name); i.Description = Util.Truncate(255, r.Description); });
        }
    }

    internal class ImportWorkorderItemType : ImportForm
    {
        public ImportWorkorderItemType() : base("workorder item types", typeof(FHNameDescription)) { }

        protected override void Import(string file, ImportLog log)
        {
            // Workorder item types copy name and description, each cut to 255 characters.
            ImportNamedList<WorkorderItemTypes, WorkorderItemType>(file, log, WorkorderItemTypes.GetItems, c => c.Add(), i => i.Name,
                (i, r) => { i.Name = Util.Truncate(255, r.Name); i.Description = Util.Truncate(255, r.Description); });
        }
    }
}
