// Stand-in for QuickBooks' qbXML request processor (QBXMLRP2.RequestProcessor; no COM or QuickBooks
// here). The "company file open in QuickBooks" is an XML file named by the program's appSettings key
// QuickBooksCompanyFile (or the QUICKBOOKS_COMPANY_FILE environment variable); without one,
// BeginSession fails as QuickBooks does when it cannot open a company. The file holds accounts and
// dated amounts:
//   <QBCompany>
//     <Account name="Product Sales" type="Income"/>            (Income, CostOfGoodsSold, Expense,
//     <Transaction account="Product Sales" date="2024-01-15" amount="1200.00"/>  OtherIncome, OtherExpense)
//   </QBCompany>
// ProcessRequest answers GeneralSummaryReportQueryRq for ProfitAndLossStandard, by month or in total,
// in the qbXML report shape (TextRow section titles, one DataRow per account with ColData per
// column, a TOTAL column); other requests get an error status.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace Interop.QBXMLRP2
{
    /// <summary>
    /// Imitates the qbXML request processor over an XML company file. OpenConnection only sets a
    /// flag. BeginSession loads the file and issues a fresh ticket, which EndSession,
    /// QBXMLVersionsForSession and ProcessRequest must be given. ProcessRequest builds a Profit
    /// &amp; Loss summary report from the file's Account and Transaction elements, with one amount
    /// column per month or one for the whole period. The requested file mode is ignored, and only
    /// one ticket is held at a time.
    /// </summary>
    public enum QBFileMode { qbFileOpenSingleUser = 0, qbFileOpenMultiUser = 1, qbFileOpenDoNotCare = 2 }

    [ComVisible(true), ProgId("QBXMLRP2.RequestProcessor")]
    public class RequestProcessor2
    {
        private bool _connected;
        private string _ticket;
        private XDocument _company;

        /// <summary>
        /// Only sets a flag: appID and appName are ignored, whereas QuickBooks' OpenConnection
        /// connects the named application to QuickBooks.
        /// </summary>
        public void OpenConnection(string appID, string appName) { _connected = true; }

        public void CloseConnection() { _connected = false; _ticket = null; _company = null; }

        /// <summary>An empty name means the company file QuickBooks has open: the one the settings name.</summary>
        public string BeginSession(string qbFileName, QBFileMode reqFileMode)
        {
            if (!_connected) throw new COMException("A connection to QuickBooks has not been opened.", unchecked((int)0x80040402));
            string file = qbFileName;
            if (string.IsNullOrEmpty(file)) file = ConfigurationManager.AppSettings["QuickBooksCompanyFile"];
            if (string.IsNullOrEmpty(file)) file = Environment.GetEnvironmentVariable("QUICKBOOKS_COMPANY_FILE");
            if (string.IsNullOrEmpty(file) || !File.Exists(file))
                throw new COMException("Could not start QuickBooks: no company file is open.", unchecked((int)0x80040408));
            _company = XDocument.Load(file);
            _ticket = Guid.NewGuid().ToString("B");
            return _ticket;
        }

        public void EndSession(string ticket) { CheckTicket(ticket); _ticket = null; }

        public string[] QBXMLVersionsForSession(string ticket)
        {
            CheckTicket(ticket);
            // A fixed list, whatever the company file holds, whereas QuickBooks reports the qbXML
            // versions its installed edition supports.
            return new[] { "1.0", "1.1", "2.0", "2.1", "3.0", "4.0", "5.0", "6.0", "7.0", "8.0", "10.0", "13.0" };
        }

        private void CheckTicket(string ticket)
        {
            if (_ticket == null || ticket != _ticket) throw new COMException("The ticket parameter is invalid.", unchecked((int)0x80040400));
        }

        public string ProcessRequest(string ticket, string inputRequest)
        {
            CheckTicket(ticket);
            XDocument rq = XDocument.Parse(inputRequest);
            var rs = new XElement("QBXMLMsgsRs");
            XElement msgs = rq.Root.Element("QBXMLMsgsRq");
            if (msgs != null)
                foreach (XElement r in msgs.Elements())
                {
                    string name = r.Name.LocalName;
                    string rsName = name.EndsWith("Rq") ? name.Substring(0, name.Length - 2) + "Rs" : name + "Rs";
                    var answer = new XElement(rsName, new XAttribute("requestID", (string)r.Attribute("requestID") ?? ""));
                    // Only a ProfitAndLossStandard GeneralSummaryReportQueryRq is answered in this
                    // stub; QuickBooks answers many other request types that get status 3 here.
                    if (name == "GeneralSummaryReportQueryRq" && (string)r.Element("GeneralSummaryReportType") == "ProfitAndLossStandard")
                    {
                        answer.Add(new XAttribute("statusCode", "0"), new XAttribute("statusSeverity", "Info"), new XAttribute("statusMessage", "Status OK"));
                        answer.Add(ProfitAndLoss(r));
                    }
                    else
                        answer.Add(new XAttribute("statusCode", "3"), new XAttribute("statusSeverity", "Error"),
                                   new XAttribute("statusMessage", "The request " + name + " is not supported by this company service."));
                    rs.Add(answer);
                }
            return new XDocument(new XDeclaration("1.0", null, null), new XElement("QBXML", rs)).ToString();
        }

        private static readonly string[][] Sections =
        {
            new[] { "Income", "Income", "Ordinary Income/Expense" },
            new[] { "CostOfGoodsSold", "Cost of Goods Sold", "Ordinary Income/Expense" },
            new[] { "Expense", "Expense", "Ordinary Income/Expense" },
            new[] { "OtherIncome", "Other Income", "Other Income/Expense" },
            new[] { "OtherExpense", "Other Expense", "Other Income/Expense" },
        };

        /// <summary>The account types an AccountTypeFilter value takes in; no filter takes all.</summary>
        private static string[] TypesFor(string filter)
        {
            switch (filter)
            {
                case null: return Sections.Select(s => s[0]).ToArray();
                case "Income": case "OrdinaryIncome": return new[] { "Income" };
                case "CostOfSales": return new[] { "CostOfGoodsSold" };
                case "Expense": case "OrdinaryExpense": return new[] { "Expense" };
                case "OtherIncome": return new[] { "OtherIncome" };
                case "OtherExpense": return new[] { "OtherExpense" };
                default: return new string[0];
            }
        }

        private XElement ProfitAndLoss(XElement rq)
        {
            CultureInfo inv = CultureInfo.InvariantCulture;
            XElement period = rq.Element("ReportPeriod");
            DateTime from = period != null ? DateTime.Parse((string)period.Element("FromReportDate"), inv) : new DateTime(DateTime.Today.Year, 1, 1);
            DateTime to = period != null ? DateTime.Parse((string)period.Element("ToReportDate"), inv) : DateTime.Today;
            bool byMonth = (string)rq.Element("SummarizeColumnsBy") == "Month";
            string[] types = TypesFor((string)rq.Elements("ReportAccountFilter").Elements("AccountTypeFilter").FirstOrDefault());

            // Column 1 is the label; then one column a month (or one for the whole period) and TOTAL.
            var columns = new List<KeyValuePair<DateTime, DateTime>>();
            if (byMonth)
                for (DateTime m = new DateTime(from.Year, from.Month, 1); m <= to; m = m.AddMonths(1))
                    columns.Add(new KeyValuePair<DateTime, DateTime>(m < from ? from : m, m.AddMonths(1).AddDays(-1) > to ? to : m.AddMonths(1).AddDays(-1)));
            else columns.Add(new KeyValuePair<DateTime, DateTime>(from, to));

            var report = new XElement("ReportRet",
                new XElement("ReportTitle", "Profit & Loss"),
                new XElement("ReportSubtitle", from.ToString("MMMM yyyy", inv) + " through " + to.ToString("MMMM yyyy", inv)),
                new XElement("ReportBasis", "Accrual"),
                new XElement("NumColumns", columns.Count + 2),
                new XElement("ColDesc", new XAttribute("colID", 1), new XAttribute("dataType", "STRTYPE"), new XElement("ColTitle", new XAttribute("titleRow", 1)), new XElement("ColType", "Label")));
            for (int c = 0; c < columns.Count; c++)
                report.Add(new XElement("ColDesc", new XAttribute("colID", c + 2), new XAttribute("dataType", "AMTTYPE"),
                    new XElement("ColTitle", new XAttribute("titleRow", 1), new XAttribute("value", byMonth ? columns[c].Key.ToString("MMM yy", inv) : "TOTAL")), new XElement("ColType", "Amount")));
            if (byMonth)
                report.Add(new XElement("ColDesc", new XAttribute("colID", columns.Count + 2), new XAttribute("dataType", "AMTTYPE"),
                    new XElement("ColTitle", new XAttribute("titleRow", 1), new XAttribute("value", "TOTAL")), new XElement("ColType", "Total")));

            var data = new XElement("ReportData");
            int row = 0;
            string group = null;
            var transactions = _company.Root.Elements("Transaction").ToList();
            foreach (string[] section in Sections.Where(s => types.Contains(s[0])))
            {
                var accounts = _company.Root.Elements("Account").Where(a => (string)a.Attribute("type") == section[0]).ToList();
                if (accounts.Count == 0) continue;
                if (group != section[2]) data.Add(new XElement("TextRow", new XAttribute("rowNumber", ++row), new XAttribute("value", group = section[2])));
                data.Add(new XElement("TextRow", new XAttribute("rowNumber", ++row), new XAttribute("value", section[1])));
                var totals = new decimal[columns.Count];
                foreach (XElement account in accounts)
                {
                    string name = (string)account.Attribute("name");
                    var dataRow = new XElement("DataRow", new XAttribute("rowNumber", ++row),
                        new XElement("RowData", new XAttribute("rowType", "account"), new XAttribute("value", name)),
                        new XElement("ColData", new XAttribute("colID", 1), new XAttribute("value", name)));
                    decimal sum = 0;
                    for (int c = 0; c < columns.Count; c++)
                    {
                        DateTime a = columns[c].Key, b = columns[c].Value;
                        decimal v = transactions.Where(t => (string)t.Attribute("account") == name)
                            .Where(t => { DateTime d = DateTime.Parse((string)t.Attribute("date"), inv); return d >= a && d <= b; })
                            .Sum(t => decimal.Parse((string)t.Attribute("amount"), inv));
                        sum += v; totals[c] += v;
                        dataRow.Add(new XElement("ColData", new XAttribute("colID", c + 2), new XAttribute("value", v.ToString("0.00", inv))));
                    }
                    if (byMonth) dataRow.Add(new XElement("ColData", new XAttribute("colID", columns.Count + 2), new XAttribute("value", sum.ToString("0.00", inv))));
                    data.Add(dataRow);
                }
                var subtotal = new XElement("SubtotalRow", new XAttribute("rowNumber", ++row), new XElement("ColData", new XAttribute("colID", 1), new XAttribute("value", "Total " + section[1])));
                for (int c = 0; c < columns.Count; c++) subtotal.Add(new XElement("ColData", new XAttribute("colID", c + 2), new XAttribute("value", totals[c].ToString("0.00", inv))));
                if (byMonth) subtotal.Add(new XElement("ColData", new XAttribute("colID", columns.Count + 2), new XAttribute("value", totals.Sum().ToString("0.00", inv))));
                data.Add(subtotal);
            }
            report.Add(new XElement("NumRows", row), data);
            return report;
        }
    }
}
