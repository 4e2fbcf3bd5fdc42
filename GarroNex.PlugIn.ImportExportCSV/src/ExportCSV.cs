// Export of the selected clients, parts or units to a CSV file in the layouts of csv.cs
// (missing from the shipped sources, written from its callers in ImportExportCSV.cs).
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using FileHelpers;
using GARRATO.GarroNex.BLL;

namespace GarroNex.PlugIn.ImportExportCSV
{
    /// <summary>
    /// Stateless helper: each export loads the chosen business objects one at a time, copies their
    /// values into flat record objects of string fields, and passes the finished list to a
    /// FileHelpers engine that writes the CSV.
    /// </summary>
    internal static class ExportCSV
    {
        /// <summary>
        /// Asks for the file, then writes one row per selected object, with a header row.
        /// </summary>
        public static void ExportList(RootObjectTypes objectType, List<Guid> objectIDList)
        {
            // A null or empty selection returns before any dialog appears, so nothing is asked,
            // written or reported.
            if (objectIDList == null || objectIDList.Count == 0) return;
            // Only these three types have a record builder in the switch below; any other type
            // stops here with a message, before the file dialog opens.
            if (objectType != RootObjectTypes.Client && objectType != RootObjectTypes.Part && objectType != RootObjectTypes.Unit)
            {
                MessageBox.Show("Export of " + objectType.ToString() + " is not supported");
                return;
            }

            string file;
            // The dialog is disposed as soon as its path has been read, before the slower loading
            // and writing begin.
            using (SaveFileDialog sfd = new SaveFileDialog())
            {
                sfd.Title = "Export " + objectType.ToString() + " list";
                sfd.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*";
                sfd.DefaultExt = "csv";
                // The suggested name is the enum name plus "s.csv", for example "Parts.csv" for
                // RootObjectTypes.Part.
                sfd.FileName = objectType.ToString() + "s.csv";
                // Cancelling returns without writing anything; leaving the using block still
                // disposes the dialog.
                if (sfd.ShowDialog() != DialogResult.OK) return;
                file = sfd.FileName;
            }

            try
            {
                // The wait cursor covers both loading and writing, and the finally block restores
                // the default cursor whether the export succeeds or fails.
                Cursor.Current = Cursors.WaitCursor;
                switch (objectType)
                {
                    case RootObjectTypes.Client:
                        // The whole record list is built before Write runs, so a failure while
                        // loading any selected object ends the export before the target file is
                        // created or replaced.
                        Write(file, ClientRecords(objectIDList));
                        break;
                    case RootObjectTypes.Part:
                        Write(file, PartRecords(objectIDList));
                        break;
                    case RootObjectTypes.Unit:
                        Write(file, UnitRecords(objectIDList));
                        break;
                }
            }
            catch (Exception ex)
            {
                // Errors from loading or writing are shown to the user and not rethrown, so the
                // caller gets a normal return either way.
                MessageBox.Show("Export failed:\r\n" + Util.CrackException(ex));
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        private static void Write<T>(string file, List<T> records) where T : class
        {
            FileHelperEngine<T> engine = new FileHelperEngine<T>();
            // GetFileHeader builds a header line from the fields of T, and assigning it to
            // HeaderText makes WriteFile put that line first, ahead of one line per record in list
            // order.
            engine.HeaderText = engine.GetFileHeader();
            engine.WriteFile(file, records);
        }

        private static string Name(RootObjectTypes t, Guid id)
        {
            // Guid.Empty marks an unset reference, which becomes an empty cell without any lookup.
            if (id == Guid.Empty) return "";
            return NameFetcher.GetName(t, id);
        }

        private static List<FHClient> ClientRecords(List<Guid> ids)
        {
            List<FHClient> l = new List<FHClient>();
            foreach (Guid id in ids)
            {
                // Objects load in the order of the id list, so the rows follow the selection
                // order, and a repeated id gives a repeated row.
                Client c = Client.GetItemNoMRU(id);
                FHClient r = new FHClient();
                r.Name = c.Name;
                // Mail columns come from MailToAddress and delivery columns from GoToAddress, each
                // address part in its own column.
                r.MailAddress = c.MailToAddress.DeliveryAddress;
                r.MailCity = c.MailToAddress.City;
                r.MailStateProvince = c.MailToAddress.StateProv;
                r.MailCountry = c.MailToAddress.Country;
                r.MailPostal = c.MailToAddress.Postal;
                r.DeliveryAddress = c.GoToAddress.DeliveryAddress;
                r.DeliveryCity = c.GoToAddress.City;
                r.DeliveryStateProvince = c.GoToAddress.StateProv;
                r.DeliveryCountry = c.GoToAddress.Country;
                r.DeliveryPostal = c.GoToAddress.Postal;
                r.Contact = c.Contact;
                r.ContactNotes = c.ContactNotes;
                r.Phone1 = c.Phone1;
                r.Phone2 = c.Phone2;
                r.Phone3 = c.Phone3;
                r.Phone4 = c.Phone4;
                r.Phone5 = c.Phone5;
                r.EmailAddress = c.Email;
                r.AccountNumber = c.AccountNumber;
                r.WebSite = c.WebAddress;
                r.GeneralNotes = c.Notes;
                r.TechNotes = c.TechNotes;
                r.PopupNotes = c.PopUpNotes;
                // Linked records are written by name through Name, not by id, so an unset link
                // gives an empty cell.
                r.ClientGroup = Name(RootObjectTypes.ClientGroup, c.ClientGroupID);
                r.DispatchZone = Name(RootObjectTypes.DispatchZone, c.DispatchZoneID);
                r.Region = Name(RootObjectTypes.Region, c.RegionID);
                l.Add(r);
            }
            return l;
        }

        private static List<FHPart> PartRecords(List<Guid> ids)
        {
            List<FHPart> l = new List<FHPart>();
            foreach (Guid id in ids)
            {
                Part p = Part.GetItemMRU(id, false);
                FHPart r = new FHPart();
                r.Name = p.Name;
                r.Number = p.PartNumber;
                r.UnitOfMeasure = Name(RootObjectTypes.UnitOfMeasure, p.UnitOfMeasureID);
                // InvariantCulture keeps the decimal separator a point on every machine, so 12.5
                // is written as "12.5" and never "12,5".
                r.Cost = p.Cost.ToString(System.Globalization.CultureInfo.InvariantCulture);
                r.Retail = p.Retail.ToString(System.Globalization.CultureInfo.InvariantCulture);
                r.Category = Name(RootObjectTypes.PartCategory, p.PartCategoryID);
                r.UPC = p.UPC;
                // Booleans are written as the lowercase words true and false.
                r.TrackSerialNumber = p.TrackSerialNumber ? "true" : "false";
                r.WholeSaler = Name(RootObjectTypes.Vendor, p.WholesalerID);
                r.WholeSalerNumber = p.WholesalerNumber;
                r.AlternativeWholeSaler = Name(RootObjectTypes.Vendor, p.AlternativeWholesalerID);
                r.AlternativeWholeSalerNumber = p.AlternativeWholesalerNumber;
                r.Manufacturer = Name(RootObjectTypes.Vendor, p.ManufacturerID);
                r.ManufacturerNumber = p.ManufacturerNumber;
                r.Notes = p.Notes;
                l.Add(r);
            }
            return l;
        }

        private static List<FHUnit> UnitRecords(List<Guid> ids)
        {
            List<FHUnit> l = new List<FHUnit>();
            foreach (Guid id in ids)
            {
                Unit u = Unit.GetItemMRU(id, false);
                FHUnit r = new FHUnit();
                r.Serial = u.Serial;
                r.Client = Name(RootObjectTypes.Client, u.ClientID);
                // The cell stays empty when the unit has no model; otherwise it gets the model
                // number, or the model name when Util.Has rejects the number.
                r.UnitModel = "";
                if (u.UnitModelID != Guid.Empty)
                {
                    UnitModel m = UnitModel.GetItem(u.UnitModelID);
                    r.UnitModel = Util.Has(m.ModelNumber) ? m.ModelNumber : m.Name;
                }
                r.Notes = u.Notes;
                r.PurchasedFromVendor = Name(RootObjectTypes.Vendor, u.PurchasedFromID);
                r.SalesReceiptNumber = u.Receipt;
                // A DateTime becomes a four-digit year, two-digit month and two-digit day joined
                // by hyphens; null or any other value gives an empty cell.
                r.PurchasedDate = u.PurchasedDate is DateTime ? ((DateTime)u.PurchasedDate).ToString("yyyy-MM-dd") : "";
                r.Description = u.Description;
                r.Metered = u.Metered ? "true" : "false";
                r.WarrantyLength = u.WarrantyLength.ToString();
                l.Add(r);
            }
            return l;
        }
    }
}
