using System;
using System.IO;
using System.Linq;
using System.Threading;
using AlneBex.DMS;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Portal2Transport.ToClient;
using AlneBex.ServiceModel.Transport.Portal_2_Transport.ToService;
using CardPaymentApi;
using Newtonsoft.Json;
using Ninject;
using PortalServiceModel.ViewModels;
using Xunit;
using static Portal2.Module.Tests.TestEnvironment;

namespace Portal2.Module.Tests
{
    /// <summary>
    /// Each test leaves its records on the portal, the card-payment service and in SQL, then starts the
    /// module as the service does: every job makes its first run at once (the next one ten minutes
    /// later), or when a desktop client's message asks for it.
    /// </summary>
    public class PortalSyncTests
    {
        [Fact]
        public void DocumentsAClientPutOnThePortalAreFiledAndTheDesktopIsTold()
        {
            var (contactID, taxEntityID) = NewClient();
            // Two at once: the job downloads them side by side and saves both through the one DocManager.
            var uploaded = new[] { "return", "receipts" }.Select(name =>
            {
                string file = Path.Combine(Root, Unique(name) + ".pdf");
                File.WriteAllText(file, "%PDF-1.4 " + name);
                DocumentDTO document = Manager.Instance.CreateDocument(new FileInfo(file), taxEntityID, 0, Path.GetFileName(file), ".pdf", true, 2023, null);
                // Uploaded by the client: waiting for the firm to fetch it.
                Firm.Documents.Single(x => x.ID == document.ID).Autodownload = true;
                return (document.ID, name);
            }).ToList();

            using (var module = Start())
            {
                foreach (var (portalID, name) in uploaded)
                {
                    Assert.True(WaitFor(() => Scalar("SELECT fldDocumentID FROM tblDocuments WHERE Portal2ID = @p0", portalID) != null));
                    int documentID = Convert.ToInt32(Scalar("SELECT fldDocumentID FROM tblDocuments WHERE Portal2ID = @p0", portalID));
                    var document = module.Kernel.Get<IDocManager>().Get(documentID);
                    Assert.Equal(contactID, document.ContactID);
                    Assert.Equal("%PDF-1.4 " + name, File.ReadAllText(document.PhysicalLocation));
                    Assert.False(Firm.Documents.Single(x => x.ID == portalID).Autodownload);
                    Assert.True(WaitFor(() => Desktop.Sent<RefreshOTDocumentsMessagePortal2>().Any(x => x.Message.DocumentIDs.Contains(documentID) && x.To == TransportClientType.Flex)));
                }
            }
        }

        [Fact]
        public void DocumentNamedLikeAFileAlreadyInTheContactsFolderIsFiledUnderANumberedName()
        {
            var (contactID, taxEntityID) = NewClient();
            string name = Unique("scan {2023} ") + ".pdf", file = Path.Combine(Root, name);
            File.WriteAllText(file, "%PDF-1.4 new");
            string folder = LinqLayer.Utility.GetDocumentFolderPath(contactID, 0, 0, 0, 0, false);
            Directory.CreateDirectory(folder);
            File.WriteAllText(folder + name, "kept");
            DocumentDTO document = Manager.Instance.CreateDocument(new FileInfo(file), taxEntityID, 0, name, ".pdf", true, 2023, null);
            Firm.Documents.Single(x => x.ID == document.ID).Autodownload = true;

            using (var module = Start())
            {
                Assert.True(WaitFor(() => Scalar("SELECT fldDocumentID FROM tblDocuments WHERE Portal2ID = @p0", document.ID) != null));
                var filed = module.Kernel.Get<IDocManager>().Get(Convert.ToInt32(Scalar("SELECT fldDocumentID FROM tblDocuments WHERE Portal2ID = @p0", document.ID)));
                Assert.Equal("%PDF-1.4 new", File.ReadAllText(filed.PhysicalLocation));
                Assert.Equal("kept", File.ReadAllText(folder + name));
            }
        }

        [Fact]
        public void PaymentAppliedOnThePortalBecomesALocalPaymentAndTheInvoiceIsSentAgain()
        {
            var (contactID, _) = NewClient();
            var (invoiceID, portalInvoiceID) = NewInvoice(contactID, onPortal: true);
            int applicationID = portalInvoiceID + 500;
            var card = new PaymentMethod { merchantId = MerchantID, creditCardType = "Visa", expiration = "0130" };
            CardPayments.PaymentMethods.Add(card);
            string paidWith = JsonConvert.SerializeObject(new { confirmation_number = "C-" + applicationID, payment_method_id = card.tokenId, transaction_history_id = "TH-" + applicationID, amount = 125.50m });
            Firm.PaymentApplications.Add(new PaymentApplicationDTO { ID = applicationID, InvoiceID = portalInvoiceID, PaymentAmount = 125.50m, APXPaymentInfo = paidWith, AppliedDate = DateTime.Today });
            Firm.Invoices.Single(x => x.Details.ID == portalInvoiceID).PDF = null;

            using (Start())
            {
                Assert.True(WaitFor(() => Scalar("SELECT fldPIPaymentID FROM tblPaymentInvoice WHERE Portal2ID = @p0", applicationID) != null));
                int paymentID = Convert.ToInt32(Scalar("SELECT fldPIPaymentID FROM tblPaymentInvoice WHERE Portal2ID = @p0", applicationID));
                Assert.Equal(invoiceID, Scalar("SELECT fldPIInvoiceID FROM tblPaymentInvoice WHERE Portal2ID = @p0", applicationID));
                Assert.Equal(new object[] { 125.50m, "C-" + applicationID, "TH-" + applicationID },
                    new[] { "fldPaymentAmount", "fldPaymentCheckCreditCardNumber", "APXTransactionHistoryID" }.Select(column => Scalar($"SELECT {column} FROM tblPayment WHERE fldPaymentID = @p0", paymentID)));
                Assert.True(WaitFor(() => Desktop.Sent<RefreshOTInvoicesAndPaymentsMessage>().Any(x => x.Message.PaymentIDs.Contains(paymentID) && x.Message.InvoiceIDs.Contains(invoiceID))));
                // The invoice went back to the portal with a PDF made here.
                Assert.StartsWith("%PDF", System.Text.Encoding.ASCII.GetString(Firm.Invoices.Single(x => x.Details.ID == portalInvoiceID).PDF ?? new byte[0]));
            }
        }

        [Fact]
        public void PaymentMethodSavedOnThePortalIsCopiedAndGivesTheClientItsPayerID()
        {
            var (contactID, taxEntityID) = NewClient();
            var method = new APXPaymentMethodDTO
            {
                ID = taxEntityID, TaxEntityID = taxEntityID, PayerID = Unique("P"), PaymentMethodID = Unique("PM"), PaymentType = "Visa",
                FourDigitNum = "4242", ExpirationDate = "12/30", AccountName = "Ann Client", IsCreditCard = true,
            };
            Firm.PaymentMethods.Add(method);

            using (Start())
            {
                Assert.True(WaitFor(() => Scalar("SELECT PaymentMethodID FROM tblAPXPayment WHERE Portal2ID = @p0", method.ID) != null));
                Assert.Equal(new object[] { method.PaymentMethodID, method.PayerID, "4242", true },
                    new[] { "PaymentMethodID", "PayerID", "FourDigitNum", "IsCreditCard" }.Select(column => Scalar($"SELECT {column} FROM tblAPXPayment WHERE Portal2ID = @p0", method.ID)));
                Assert.True(WaitFor(() => method.PayerID.Equals(Scalar("SELECT APXPayerID FROM tblContacts WHERE fldContactID = @p0", contactID))));
            }
        }

        [Fact]
        public void PayersCardsAreKeptInStepWithTheCardPaymentService()
        {
            string payerID = Unique("P");
            NewClient(payerID);
            var kept = new PaymentMethod { merchantId = MerchantID, payerId = payerID, first = "Ann", last = "Client", accountNumber = "1111", expiration = "0130", creditCardType = "Visa" };
            var removed = new PaymentMethod { merchantId = MerchantID, payerId = payerID, Deleted = true };
            CardPayments.PaymentMethods.Add(kept);
            CardPayments.PaymentMethods.Add(removed);
            Insert("INSERT INTO tblAPXPayment (PaymentMethodID, PayerID, Portal2ID) VALUES (@p0, @p1, 0)", removed.tokenId, payerID);

            using (Start())
            {
                Assert.True(WaitFor(() => Scalar("SELECT AccountName FROM tblAPXPayment WHERE PaymentMethodID = @p0", kept.tokenId) != null));
                Assert.Equal(new object[] { "Ann Client", payerID, "1111", "Visa" },
                    new[] { "AccountName", "PayerID", "FourDigitNum", "PaymentType" }.Select(column => Scalar($"SELECT {column} FROM tblAPXPayment WHERE PaymentMethodID = @p0", kept.tokenId)));
                Assert.True(WaitFor(() => Scalar("SELECT ID FROM tblAPXPayment WHERE PaymentMethodID = @p0", removed.tokenId) == null));
            }
        }

        [Fact]
        public void CardPaymentOfAPayNowInvoiceBecomesAPaymentPushedToThePortal()
        {
            string payerID = Unique("P");
            var (contactID, _) = NewClient(payerID);
            string token = Unique("T");
            var (invoiceID, portalInvoiceID) = NewInvoice(contactID, onPortal: true, payNowToken: token, payNowLink: "https://pay.example/" + token);
            var paid = new Transaction { merchantId = MerchantID, payerId = payerID, payNowTokenId = token, amount = "250.00", confirmationNumber = "C-" + token };
            CardPayments.Transactions.Add(paid);

            using (Start())
            {
                Assert.True(WaitFor(() => Scalar("SELECT fldPaymentID FROM tblPayment WHERE APXTransactionHistoryID = @p0", paid.transactionId) != null));
                int paymentID = Convert.ToInt32(Scalar("SELECT fldPaymentID FROM tblPayment WHERE APXTransactionHistoryID = @p0", paid.transactionId));
                // The payment is saved before the invoice is marked paid.
                Assert.True(WaitFor(() => true.Equals(Scalar("SELECT fldPayNowIsPaid FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID))));
                Assert.True(WaitFor(() => Firm.PaymentApplications.Any(x => x.InvoiceID == portalInvoiceID && x.PaymentAmount == 250m)));
                Assert.True(paid.isPmSynced);
                Assert.True(WaitFor(() => Desktop.Sent<RefreshOTInvoicesAndPaymentsMessage>().Any(x => x.Message.PaymentIDs.Contains(paymentID) && x.To == TransportClientType.PortalWebService)));
            }
        }

        [Fact]
        public void StartUnsyncedPaymentDownloadRunsTheDownloadAtOnce()
        {
            string payerID = Unique("P");
            var (contactID, _) = NewClient(payerID);
            using (var module = Start())
            {
                // The first run finds nothing; the next would come in ten minutes.
                Thread.Sleep(3000);
                var recurring = new Transaction { merchantId = MerchantID, payerId = payerID, amount = "80.00", isRecurringPayment = true };
                CardPayments.Transactions.Add(recurring);

                Assert.True(module.Send(new StartUnsyncedPaymentDownload()));

                Assert.True(WaitFor(() => Scalar("SELECT fldPaymentID FROM tblPayment WHERE APXTransactionHistoryID = @p0", recurring.transactionId) != null, 30));
                Assert.Equal(new object[] { contactID, 80m, "APX Recurring Payment" },
                    new[] { "fldPaymentContactID", "fldPaymentAmount", "fldPaymentNote" }.Select(column => Scalar($"SELECT {column} FROM tblPayment WHERE APXTransactionHistoryID = @p0", recurring.transactionId)));
                Assert.True(recurring.isPmSynced);
            }
        }

        [Fact]
        public void LegacyDownloadsRunOnlyWhenLegacySchedulesOrPayNowInvoicesExistAtStart()
        {
            // None at start: what earlier runs left is settled.
            Scalar("UPDATE tblAPXRecurringPaymentSchedule SET Migrated = 1");
            Scalar("UPDATE tblInvoice SET fldPayNowIsPaid = 1 WHERE fldPayNowToken IS NOT NULL AND PayNowLink IS NULL");
            string token = Unique("T");
            var schedule = new Schedule { Status = 0, NumberOfPayments = 12, PaymentAmount = 5000, TotalAmount = 60000, LastPaymentDate = "2030-01-01", NextScheduledPaymentDate = DateTime.Today.AddMonths(1).ToString("yyyy-MM-dd") };
            schedule.SuccessfulPayments.Add(new ScheduledPayment { PaymentAmount = 5000, PaymentDate = DateTime.Today.ToString("yyyy-MM-dd"), ScheduledPaymentDate = DateTime.Today.ToString("yyyy-MM-dd") });
            CardPayments.Schedules.Add(schedule);
            CardPayments.PaidPayNows[token] = new PaidPayNow { AmountInCents = 9900, PaymentMethodType = "Visa" };
            var (contactID, _) = NewClient();
            int invoiceID;
            int scheduleID;
            using (var module = Start())
            {
                Thread.Sleep(3000);
                (invoiceID, _) = NewInvoice(contactID, onPortal: false, payNowToken: token);
                scheduleID = Insert("INSERT INTO tblAPXRecurringPaymentSchedule (ContactID, APXScheduleIdentifier, NextPaymentDate, SelectedMerchantProfileID, NumberOfPayments) VALUES (@p0, @p1, @p2, 'MP-1', 12)",
                    contactID, schedule.Identifier, DateTime.Today);

                Assert.True(module.Send(new StartPayNowDownload()));
                Assert.True(module.Send(new StartRecurringPaymentDownload()));
                Thread.Sleep(5000);
                Assert.Equal(false, Scalar("SELECT fldPayNowIsPaid FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID));
                Assert.Null(Scalar("SELECT fldPaymentID FROM tblPayment WHERE APXScheduleIdentifier = @p0", schedule.Identifier));
            }

            using (Start())
            {
                Assert.True(WaitFor(() => true.Equals(Scalar("SELECT fldPayNowIsPaid FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID))));
                Assert.Equal(99m, Scalar("SELECT p.fldPaymentAmount FROM tblPayment p JOIN tblPaymentInvoice i ON i.fldPIPaymentID = p.fldPaymentID WHERE i.fldPIInvoiceID = @p0", invoiceID));
                Assert.True(WaitFor(() => Scalar("SELECT fldPaymentID FROM tblPayment WHERE APXScheduleIdentifier = @p0", schedule.Identifier) != null));
                Assert.Equal(new object[] { contactID, 50m, schedule.SuccessfulPayments[0].TransactionHistoryId },
                    new[] { "fldPaymentContactID", "fldPaymentAmount", "APXTransactionHistoryID" }.Select(column => Scalar($"SELECT {column} FROM tblPayment WHERE APXScheduleIdentifier = @p0", schedule.Identifier)));
                Assert.True(WaitFor(() => 1.Equals(Scalar("SELECT NumberOfSuccessfulPayments FROM tblAPXRecurringPaymentSchedule WHERE ID = @p0", scheduleID))));
            }
        }
    }
}
