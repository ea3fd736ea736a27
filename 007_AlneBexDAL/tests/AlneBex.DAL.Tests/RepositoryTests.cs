using System;
using System.Collections.Generic;
using System.Linq;
using AlneBex.DAL.Repositories;
using AlneBex.DAL.Repositories.MyCompany;
using LinqLayer;
using Xunit;
using static AlneBex.DAL.Tests.TestEnvironment;

namespace AlneBex.DAL.Tests
{
    /// <summary>
    /// The repository jobs of the modules, each through the factories the kernel hands them, against
    /// the SQL Server stand-in.
    /// </summary>
    public class RepositoryTests
    {
        private static int NewContact(string name) => Insert("INSERT INTO tblContacts (fldCompanyName, fldCompanyID, TaxEntityID) VALUES (@p0, 0, @p1)", name, new Random().Next(100000, int.MaxValue));

        [Fact]
        public void PayNowPaymentIsRecordedAgainstItsInvoice()
        {
            int contactID = NewContact("Pay Now Co");
            int invoiceID = Insert("INSERT INTO tblInvoice (fldInvoiceContactID, fldPayNowToken, fldPayNowIsPaid, fldPayNowMerchantProfileID) VALUES (@p0, @p1, 0, @p2)", contactID, "token-" + contactID, "MP-7");

            (int invoicePaymentID, int paymentID) ids;
            using (var invoices = Get<Func<IInvoiceRepository>>()())
            {
                var invoice = invoices.Get(db => db.tblInvoices.Where(x => x.fldInvoiceID == invoiceID)).Single();
                ids = invoices.OldPayNowCreatePayment(invoice,
                    new OldPaymentStatusItemResponse { Status = "Paid", TransactionHistoryId = "TH-" + contactID, ReceiptEmailJson = "{\"AMOUNT\":\"12345\",\"PAYMENTMETHODTYPE\":\"Visa\"}" },
                    new OldAPXPayNowHistoryResponse { Item = new OldAPXPayNowHistoryItem { PayNowHistoryEventList = new List<OldAPXPayNowHistoryEventListItem>
                    {
                        new OldAPXPayNowHistoryEventListItem { EventType = "Payment", EventStatus = "Success", DateTime = new DateTime(2024, 3, 5, 12, 0, 0, DateTimeKind.Utc) },
                    } } });
            }

            using (var links = Get<Func<IPaymentInvoiceRepository>>()())
            {
                var link = links.Get(db => db.tblPaymentInvoices.Where(x => x.fldPaymentInvoiceID == ids.invoicePaymentID)).Single();
                Assert.Equal(new[] { invoiceID, ids.paymentID }, new[] { link.PIInvoiceID, link.PIPaymentID });
                Assert.Equal(123.45m, link.PIAmount);
            }
            using (var payments = Get<Func<IPaymentRepository>>()())
            {
                var payment = payments.Get(db => db.tblPayments.Where(x => x.fldPaymentID == ids.paymentID)).Single();
                Assert.Equal(contactID, payment.ContactID);
                Assert.Equal(123.45, payment.Amount, 2);
                Assert.Equal(new DateTime(2024, 3, 5), payment.PaymentDate.Date);
                Assert.Equal("TH-" + contactID, payment.APXTransactionHistoryID);
            }
            Assert.Equal(true, Scalar("SELECT fldPayNowIsPaid FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID));
        }

        [Fact]
        public void ContactUpdateIsQueued()
        {
            int contactID = NewContact("Queued Co");
            using (var queue = Get<Func<IContactUpdateQueueRepository>>()())
            {
                var update = queue.Create();
                update.ContactID = contactID;
                update.CompanyName = "Queued Co Ltd";
                update.EmailAddress = "office@queued.example";
                queue.Save();
            }

            using (var queue = Get<Func<IContactUpdateQueueRepository>>()())
            {
                var queued = queue.Get(db => db.tblContactUpdateQueues.Where(x => x.ContactID == contactID)).Single();
                Assert.Equal(new[] { "Queued Co Ltd", "office@queued.example" }, new[] { queued.CompanyName, queued.EmailAddress });
            }
        }

        [Fact]
        public void CustomReportsLoad()
        {
            int reportID = Insert("INSERT INTO ReportsCustom (ReportType, AutomationEnabled, SerializedString) VALUES (1, 1, @p0)", "<CustomReports />");
            using (var reports = Get<Func<ICustomReportsRepository>>()())
            {
                var report = reports.Get(db => db.ReportsCustoms.Where(x => x.CustomReportID == reportID), null, null).Single();
                Assert.Equal(reportID, report.CustomReportID);
                Assert.True(report.AutomationEnabled);
                Assert.Equal(1, report.Group);
            }
        }

        [Fact]
        public void ESignatureRowIsUpdatedAndItsCompanySettingsRead()
        {
            int contactID = NewContact("Signer Co");
            int esignID = Insert("INSERT INTO ESignatureInfo (ContactID, DocumentName, SignedDocumentID) VALUES (@p0, @p1, 0)", contactID, "Engagement.pdf");
            int companyID = new Random().Next(1000, 100000);
            Insert("INSERT INTO ESignatureSettings (CompanyID, Download, TemplateDownload) VALUES (@p0, 1, 0)", companyID);

            using (var signatures = Get<Func<IEsignatureRepository>>()())
            {
                var esig = signatures.Get(x => x.ESignatureInfos.Where(y => y.ID == esignID)).Single();
                Assert.Equal("Engagement.pdf", esig.DocumentName);
                esig.SignedDocumentID = 42;
                signatures.Save(esig);
            }
            Assert.Equal(42, Scalar("SELECT SignedDocumentID FROM ESignatureInfo WHERE ID = @p0", esignID));

            var settings = Get<Func<int, IEsignatureSettingsRepository>>()(companyID).Get(x => x.ESignatureSettings);
            Assert.Contains(settings, s => s.CompanyID == companyID && s.Download && !s.TemplateDownload);
        }

        [Fact]
        public void ContactFoundByTaxEntityGetsItsPayerID()
        {
            int contactID = NewContact("Payer Co");
            // Saving a contact reads the company's default tax region.
            Scalar("UPDATE tblMyCompanyInfo2 SET DefaultTaxRegionID = 1 WHERE fldCompanyID = 0");
            int taxEntityID = Convert.ToInt32(Scalar("SELECT TaxEntityID FROM tblContacts WHERE fldContactID = @p0", contactID));
            using (var contacts = Get<Func<IContactRepository>>()())
            {
                var contact = contacts.Get(x => x.tblContacts.Where(y => y.TaxEntityID == taxEntityID), null, null).Single();
                contact.APXPayerID = "98765";
                contacts.Save(contact);
            }
            Assert.Equal("98765", Scalar("SELECT APXPayerID FROM tblContacts WHERE fldContactID = @p0", contactID));
        }

        [Fact]
        public void CompanyRecordIsRead()
        {
            var company = Get<IMyCompany1Repository>().Get(x => x.tblMyCompanyInfos.Where(y => y.fldCompanyID == 0), null, null).Single();
            Assert.Equal(Scalar("SELECT fldCompanyName FROM tblMyCompanyInfo WHERE fldCompanyID = 0"), company.CompanyName);
        }
    }
}
