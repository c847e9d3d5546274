// Stand-in for the Peachtree accounting program's SDK server (PeachwServer.Login; no COM or
// Peachtree here): Login.GetApplication, Application (CompanyIsOpen, OpenPreviousCompany,
// CloseCompany, GetAccountingPeriods, CreateExporter) and Export, which writes a company's records
// to an XML file the caller reads back. The "previous company" is a folder named by the program's
// appSettings key PeachtreeCompanyFolder (or the PEACHTREE_COMPANY_FOLDER environment variable),
// holding the records in the shape of Peachtree's XML exports:
//   Company.xml        <PAW_Company><FiscalYearStart>2024-01-01</FiscalYearStart><CurrentPeriod>1</CurrentPeriod></PAW_Company>
//   Accounts.xml       <PAW_Accounts><PAW_Account><ID/><Description/><Acct_Type_Description/>...
//   GeneralLedger.xml  <PAW_GeneralLedgerRows><PAW_GeneralLedgerRow><AccountID/><Date/><Amount/>...
//   Inventory.xml      <PAW_Items><PAW_Item><ID/><Description/>...
//   Invoices.xml       <PAW_Invoices><PAW_Invoice><Date/><SalesLines><SalesLine><Item_ID/><Amount/><Cost_of_Sales_Amount/>...
// An export writes every field a record holds (the field list is kept but chooses nothing), keeping
// only the records whose Date falls in the date filter when one is set. Dates are written
// month/day/year, as Peachtree's en-US exports.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace PeachtreeAccounting
{
    public enum PeachwIEObj { PeachwIEObj_Account = 0, PeachwIEObj_GL = 1, PeachwIEObj_Inventory = 2, PeachwIEObj_Invoice = 3 }
    public enum PeachwIEFileType { PeachwIEFileType_XML = 0 }
    public enum PeachwIEDateFilterOperation { PeachwIEDateFilterOperation_All = 0, PeachwIEDateFilterOperation_Between = 1 }
    public enum PeachwInvoiceFields
    {
        PeachwInvoiceFields_ClientID, PeachwInvoiceFields_Ref_Num, PeachwInvoiceFields_Date, PeachwInvoiceFields_SalesTaxCode,
        PeachwInvoiceFields_LineItems_Item_ID, PeachwInvoiceFields_LineItems_Amount, PeachwInvoiceFields_LineItems_Cost_of_Sales_Amount
    }

    [ComVisible(true), ProgId("PeachwServer.Login")]
    public class Login
    {
        /// <summary>The application object for an SDK partner. This stand-in holds no partner-security setting, so it
        /// refuses no one and checks no name or password (it makes no key either).</summary>
        public Application GetApplication(string appName, string password) { return new Application(); }
    }

    public class Application
    {
        // Peachtree keeps two fiscal years open, 13 period slots each.
        private const int SlotsPerYear = 13;
        internal string Folder;

        public bool CompanyIsOpen { get { return Folder != null; } }

        public void OpenPreviousCompany()
        {
            string folder = ConfigurationManager.AppSettings["PeachtreeCompanyFolder"];
            if (string.IsNullOrEmpty(folder)) folder = Environment.GetEnvironmentVariable("PEACHTREE_COMPANY_FOLDER");
            if (string.IsNullOrEmpty(folder) || !File.Exists(Path.Combine(folder, "Company.xml")))
                throw new COMException("The company could not be opened.", unchecked((int)0x800436E6));
            Folder = folder;
        }

        public void CloseCompany() { Folder = null; }

        internal XDocument Load(string file)
        {
            if (Folder == null) throw new COMException("No company is open.", unchecked((int)0x800436E5));
            string path = Path.Combine(Folder, file);
            return File.Exists(path) ? XDocument.Load(path) : null;
        }

        /// <summary>Monthly periods of the two open fiscal years. The arrays hold a period's first and last day
        /// at slot year * 13 + period (periods counted from 1); slot 0 holds the first open day and the day before it.</summary>
        public void GetAccountingPeriods(ref int periodsPerYear, ref int currentPeriod, ref object startDates, ref object endDates)
        {
            XElement company = Load("Company.xml").Root;
            DateTime start = DateTime.Parse((string)company.Element("FiscalYearStart"), CultureInfo.InvariantCulture);
            periodsPerYear = 12;
            currentPeriod = (int?)company.Element("CurrentPeriod") ?? 1;
            var starts = new DateTime[2 * SlotsPerYear + 1];
            var ends = new DateTime[2 * SlotsPerYear + 1];
            starts[0] = start; ends[0] = start.AddDays(-1);
            for (int year = 0; year < 2; year++)
                for (int p = 1; p <= periodsPerYear; p++)
                {
                    DateTime first = start.AddMonths(year * 12 + p - 1);
                    starts[year * SlotsPerYear + p] = first;
                    ends[year * SlotsPerYear + p] = first.AddMonths(1).AddDays(-1);
                }
            startDates = starts;
            endDates = ends;
        }

        public Export CreateExporter(PeachwIEObj objectType) { return new Exporter(this, objectType); }
    }

    /// <summary>An interface, as in the SDK's type library, since it names a method as itself.</summary>
    public interface Export
    {
        void ClearExportFieldList();
        void AddToExportFieldList(int field);
        void AddToExportFieldList(PeachwInvoiceFields field);
        void SetFilename(string fileName);
        void SetFileType(PeachwIEFileType fileType);
        void SetDateFilterValue(PeachwIEDateFilterOperation operation, DateTime from, DateTime to);
        void Export();
    }

    internal class Exporter : Export
    {
        private readonly Application _app;
        private readonly PeachwIEObj _type;
        private readonly List<int> _fields = new List<int>();
        private string _fileName;
        private DateTime? _from, _to;

        internal Exporter(Application app, PeachwIEObj type) { _app = app; _type = type; }

        public void ClearExportFieldList() { _fields.Clear(); }
        public void AddToExportFieldList(int field) { _fields.Add(field); }
        public void AddToExportFieldList(PeachwInvoiceFields field) { _fields.Add((int)field); }
        public void SetFilename(string fileName) { _fileName = fileName; }
        public void SetFileType(PeachwIEFileType fileType) { }

        public void SetDateFilterValue(PeachwIEDateFilterOperation operation, DateTime from, DateTime to)
        {
            if (operation == PeachwIEDateFilterOperation.PeachwIEDateFilterOperation_Between) { _from = from; _to = to; }
            else { _from = null; _to = null; }
        }

        void Export.Export()
        {
            string file, root;
            switch (_type)
            {
                case PeachwIEObj.PeachwIEObj_Account: file = "Accounts.xml"; root = "PAW_Accounts"; break;
                case PeachwIEObj.PeachwIEObj_GL: file = "GeneralLedger.xml"; root = "PAW_GeneralLedgerRows"; break;
                case PeachwIEObj.PeachwIEObj_Inventory: file = "Inventory.xml"; root = "PAW_Items"; break;
                default: file = "Invoices.xml"; root = "PAW_Invoices"; break;
            }
            XDocument data = _app.Load(file);
            var records = data == null ? new List<XElement>() : data.Root.Elements().ToList();
            var en = new CultureInfo("en-US");
            var output = new XElement(root);
            foreach (XElement record in records)
            {
                var copy = new XElement(record);
                XElement date = copy.Element("Date");
                if (date != null)
                {
                    DateTime d = DateTime.Parse(date.Value, CultureInfo.InvariantCulture);
                    if (_from.HasValue && (d < _from.Value.Date || d > _to.Value.Date)) continue;
                    date.Value = d.ToString("M/d/yyyy", en);
                }
                output.Add(copy);
            }
            new XDocument(output).Save(_fileName);
        }
    }
}
