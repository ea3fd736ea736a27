using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using AlneBex.DAL.Repositories;
using AlneBex.ServiceModel.Relay.Models.OTAPIModels.Payment;
using LinqLayer;
using Newtonsoft.Json;
using OTAPI.Module.Services.Invoice;
using OTAPI.Module.Services.Note;
using Xunit;
using static AlneBex.DAL.Tests.TestEnvironment;

namespace OTAPI.Module.Services.Tests
{
    /// <summary>
    /// A Pay Now request for an invoice: the payment provider (a listener of this test on
    /// 127.0.0.1, named by the OldAPXUrl registry value) is asked whether the token was paid, and a
    /// paid token becomes a payment on the invoice.
    /// </summary>
    public class PaymentServiceTests : IDisposable
    {
        private readonly HttpListener provider = new HttpListener();
        private string tokenStatus = "PAIDSUCCESSFULLY";

        public PaymentServiceTests()
        {
            Assert.NotNull(Root);
            var port = FreePort();
            provider.Prefixes.Add($"http://127.0.0.1:{port}/");
            provider.Start();
            new Thread(Answer) { IsBackground = true }.Start();
            RegistrySettings.SetRegistryValue("OldAPXUrl", $"http://127.0.0.1:{port}");
            RegistrySettings.SetRegistryValue("OldAPXToken", "test-token");
            RegistrySettings.SetRegistryValue("OldAPXTokenExpiration", DateTime.Now.AddDays(30));
            RegistrySettings.SetRegistryValue("APXNReset", true);
            RegistrySettings.SetRegistryValue("APXToken", "test-token");
            RegistrySettings.SetRegistryValue("APXTokenExpiration", DateTime.Now.AddDays(30));
        }

        private static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        private void Answer()
        {
            while (provider.IsListening)
            {
                HttpListenerContext context;
                try { context = provider.GetContext(); } catch (HttpListenerException) { return; } catch (ObjectDisposedException) { return; }
                object body = context.Request.Url.AbsolutePath.EndsWith("/get_paynow_history")
                    ? (object)new { Item = new { Status = "Complete", PayNowHistoryEventList = new[] { new { EventType = "Payment", EventStatus = "Success", DateTime = new DateTime(2024, 3, 5, 12, 0, 0, DateTimeKind.Utc) } } } }
                    : new { Item = new[] { new { Status = tokenStatus, TransactionHistoryId = "TH-77", ReceiptEmailJson = "{\"AMOUNT\":\"5000\",\"PAYMENTMETHODTYPE\":\"Visa\"}" } } };
                var bytes = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(body));
                context.Response.ContentType = "application/json";
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
        }

        public void Dispose()
        {
            provider.Close();
        }

        private static PaymentService Service() => new PaymentService(Get<Func<IInvoiceRepository>>(), new InvoiceService());

        private static int NewInvoice(string token, bool paid)
        {
            int contactID = Insert("INSERT INTO tblContacts (fldCompanyName, fldCompanyID) VALUES (@p0, 0)", "Pay Now Client");
            return Insert("INSERT INTO tblInvoice (fldInvoiceContactID, fldPayNowToken, fldPayNowIsPaid) VALUES (@p0, @p1, @p2)", contactID, token, paid);
        }

        [Fact]
        public void PaidTokenBecomesAPaymentOnTheInvoice()
        {
            int invoiceID = NewInvoice("paid-" + Guid.NewGuid(), false);

            Service().CreatePayNowPayment(new PaymentPayNowModel { InvoiceId = invoiceID });

            Assert.Equal(true, Scalar("SELECT fldPayNowIsPaid FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID));
            Assert.Equal(50m, Scalar("SELECT p.fldPaymentAmount FROM tblPayment p JOIN tblPaymentInvoice pi ON pi.fldPIPaymentID = p.fldPaymentID WHERE pi.fldPIInvoiceID = @p0", invoiceID));
        }

        [Fact]
        public void UnpaidTokenWritesNothing()
        {
            tokenStatus = "Pending";
            int invoiceID = NewInvoice("unpaid-" + Guid.NewGuid(), false);

            Service().CreatePayNowPayment(new PaymentPayNowModel { InvoiceId = invoiceID });

            Assert.Equal(false, Scalar("SELECT fldPayNowIsPaid FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID));
            Assert.Equal(0, Scalar("SELECT COUNT(*) FROM tblPaymentInvoice WHERE fldPIInvoiceID = @p0", invoiceID));
        }

        [Fact]
        public void InvoiceWithoutTokenOrAlreadyPaidIsRefused()
        {
            Assert.Equal("Invoice does not have a Pay Now token",
                Assert.Throws<Exception>(() => Service().CreatePayNowPayment(new PaymentPayNowModel { InvoiceId = NewInvoice(null, false) })).Message);
            Assert.Equal("Pay Now token already marked as paid",
                Assert.Throws<Exception>(() => Service().CreatePayNowPayment(new PaymentPayNowModel { InvoiceId = NewInvoice("done-" + Guid.NewGuid(), true) })).Message);
        }
    }
}
