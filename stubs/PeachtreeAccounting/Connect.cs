// Stand-in for the Peachtree accounting program's COM automation (PeachtreeAccounting), written from
// the calls of GarroNex.PlugIn.PTI. There is no COM here: Connect hands out an application object
// over PeachwCompany, an in-memory company that keeps what is imported and exports what it holds.
// Tests reach and seed it through Connect.Company (null = the accounting program is not running).
using System;
using System.Runtime.InteropServices;

namespace PeachtreeAccounting
{
    public enum PeachwIEObj
    {
        peachwIEObjChartOfAccounts, peachwIEObjCustomerList, peachwIEObjVendorList, peachwIEObjInventoryItemsList,
        peachwIEObjSalesJournal, peachwIEObjSalesTaxAuthorities, peachwIEObjSalesTaxCodes, peachwIEObjItemTaxTypeList
    }

    public enum PeachwIEFileType { peachwIEFileTypeXML }

    /// <summary>Connection to the running accounting program; app is its application object.</summary>
    public class Connect
    {
        /// <summary>The company the running program holds; null when the program is not running.</summary>
        public static PeachwCompany Company = new PeachwCompany();

        public PeachwApplication app;

        public Connect()
        {
            if (Company == null)
                throw new COMException("Peachtree Accounting is not running.", unchecked((int)0x800401E3));
            app = new PeachwApplication(Company);
        }
    }

    public class PeachwApplication
    {
        readonly PeachwCompany company;

        internal PeachwApplication(PeachwCompany company) { this.company = company; }

        public bool CompanyIsOpen { get { return company.IsOpen; } }
        public string CurrentCompanyName { get { return Open().Name; } }
        public string CurrentCompanyGUID { get { return Open().GUID; } }
        public string CompanyPath { get { return Open().Path; } }
        public string ProductVersion { get { return company.ProductVersion; } }

        public object CreateExporter(PeachwIEObj obj) { return new PeachwIE(Open(), obj); }
        public object CreateImporter(PeachwIEObj obj) { return new PeachwIE(Open(), obj); }

        PeachwCompany Open()
        {
            if (!company.IsOpen) throw new COMException("No company is open.", unchecked((int)0x80040400));
            return company;
        }
    }

    public interface IExport
    {
        void ClearExportFieldList();
        void AddToExportFieldList(int field);
        void SetFileType(PeachwIEFileType type);
        void SetFilename(string filename);
        void Export();
    }

    public interface IImport2
    {
        void ClearImportFieldList();
        void AddToImportFieldList(int field);
        void SetFileType(PeachwIEFileType type);
        void SetFilename(string filename);
        void Import();
    }
}
