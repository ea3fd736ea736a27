using System.IO;
using System.Linq;
using CustomReportsAutomation.Module;
using LinqLayer;

namespace ReportsGenerator
{
    public static partial class ReportGenerator
    {
        /// <summary>
        /// The invoice as a PDF (bill-to, its time cards, total and balance due), written under
        /// %TEMP%/PelriNor/Invoices and opened for reading; the caller disposes the stream.
        /// </summary>
        public static Stream GetReportStream(Invoice invoice)
        {
            var report = new ReportDataHolder
            {
                Title = "Invoice " + invoice.InvoiceNumber,
                CompanyName = GetMyCompanyName(),
                Period = invoice.InvoiceDate.ToShortDateString(),
                Description = "Bill to: " + invoice.CompanyName,
                VersionText = ReportUtility.REPORT_VERSION_STRING,
            };
            report.Columns.Add(new ReportColumn { Header = "Date", Width = 1.2 });
            report.Columns.Add(new ReportColumn { Header = "Staff", Width = 2 });
            report.Columns.Add(new ReportColumn { Header = "Work Code", Width = 3 });
            report.Columns.Add(new ReportColumn { Header = "Hours", Width = 1, Numeric = true });
            report.Columns.Add(new ReportColumn { Header = "Amount", Width = 1.5, Numeric = true });

            using (var db = NewDataContext())
            {
                foreach (var row in db.tblTimeCards.Where(x => x.fldTimeCardInvoiceID == invoice.InvoiceID).OrderBy(x => x.fldTimeCardDate).ToList())
                {
                    var card = new TimeCard(row);
                    report.Add(ReportLineKind.Detail, row.fldTimeCardDate?.ToShortDateString(), Utility.GetStaffFullName(row.fldTimeCardEmployeeID ?? 0),
                               Utility.GetWorkCodeDescription(row.fldTimeCardWorkCodeID ?? 0), card.BillableTime.ToString("N2"), Money(card.BillableAmountPlusOverRide));
                }
            }
            report.Add(ReportLineKind.Total, "", "", "Invoice Total", "", Money(invoice.Invoice_Total));
            report.Add(ReportLineKind.Detail, "", "", "Balance Due", "", Money(invoice.Balance));

            var path = Path.Combine(Path.GetTempPath(), "PelriNor", "Invoices", $"Invoice_{invoice.InvoiceNumber}_{invoice.InvoiceID}.pdf");
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllBytes(path, PdfReportWriter.Write(report));
            return new FileStream(path, FileMode.Open, FileAccess.Read);
        }
    }
}
