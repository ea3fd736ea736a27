// Stand-in for the card-payment provider's web API (a billing service not to be had). On 127.0.0.1 it
// answers the routes LinqLayer's APX classes call: the current API under /api (token from
// /api/authenticate, merchant calls under /api/merchantwebapi) and the legacy one under
// /api/merchantwebapi/v8. It settles nothing by itself: a pay-now link reads unpaid, a schedule has no
// successful payment and no transaction waits to be synced, unless a test records one through the
// public members below. Marking a transaction synced is kept, so it is not handed out again.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using Loopback;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace CardPaymentApi
{
    /// <summary>A settled card or bank payment (field names as the API sends them).</summary>
    public class Transaction
    {
        public string transactionId = Guid.NewGuid().ToString("N");
        public string merchantId;
        public string payerId;
        public string payNowTokenId;
        public string amount;
        public string originalAmount;
        public string surchargeFee = "0";
        public bool transferSurcharge;
        public string confirmationNumber;
        public string paymentMethodId;
        public string paymentMethodType;
        public bool isRecurringPayment;
        public string status = "Approved";
        public DateTime created = DateTime.UtcNow;
        public DateTime createdAt = DateTime.UtcNow;
        public bool isPmSynced;
    }

    /// <summary>A payer's saved card or bank account.</summary>
    public class PaymentMethod
    {
        public string tokenId = Guid.NewGuid().ToString("N");
        public string merchantId;
        public string payerId;
        public string first;
        public string last;
        public string accountNumber;
        public string expiration;
        public string creditCardType;
        public bool isBankAccount;
        [JsonIgnore] public bool Deleted;
    }

    /// <summary>A legacy recurring schedule; amounts in cents, dates as the API writes them (yyyy-MM-dd).</summary>
    public class Schedule
    {
        public string Identifier = Guid.NewGuid().ToString();
        public int Status;
        public int NumberOfPayments;
        public long PaymentAmount;
        public long TotalAmount;
        public string LastPaymentDate;
        public string NextScheduledPaymentDate = "1900-01-01";
        public List<ScheduledPayment> SuccessfulPayments = new List<ScheduledPayment>();
    }

    public class ScheduledPayment
    {
        public string TransactionHistoryId = Guid.NewGuid().ToString("N");
        public string ScheduledPaymentDate;
        public string PaymentDate;
        public long PaymentAmount;
    }

    /// <summary>A legacy pay-now link that was paid.</summary>
    public class PaidPayNow
    {
        public string TransactionHistoryId = Guid.NewGuid().ToString("N");
        public long AmountInCents;
        public string PaymentMethodType;
        public DateTime PaidAt = DateTime.UtcNow;
    }

    public class CardPaymentServer : LoopbackHttpServer
    {
        /// <summary>The status the legacy API gives a paid pay-now link.</summary>
        public const string LegacyPaidStatus = "PAIDSUCCESSFULLY";

        private readonly object sync = new object();
        private readonly HashSet<string> tokens = new HashSet<string>();

        public CardPaymentServer(int port) : base(port)
        {
        }

        public List<Transaction> Transactions { get; } = new List<Transaction>();
        public List<PaymentMethod> PaymentMethods { get; } = new List<PaymentMethod>();
        public List<Schedule> Schedules { get; } = new List<Schedule>();
        public Dictionary<string, PaidPayNow> PaidPayNows { get; } = new Dictionary<string, PaidPayNow>();

        protected override void Serve(HttpListenerContext context)
        {
            HttpStatusCode status = HttpStatusCode.OK;
            object body;
            try
            {
                string json;
                using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                    json = reader.ReadToEnd();
                string path = context.Request.Url.AbsolutePath.TrimEnd('/').ToLowerInvariant();
                lock (sync)
                {
                    if (path.StartsWith("/api/merchantwebapi/v8/"))
                        body = Legacy(context.Request, path.Substring(23), ref status);
                    else if (path == "/api/authenticate/get_token_secure")
                        body = SignIn(context.Request, ref status);
                    else if (path.StartsWith("/api/merchantwebapi/"))
                        body = Authorized(context.Request) ? Current(context.Request, path.Substring(20), json, ref status) : Refuse(ref status);
                    else
                        body = Missing(path, ref status);
                }
            }
            catch (Exception e)
            {
                status = HttpStatusCode.BadRequest;
                body = new { status = 400, error = e.Message, Message = e.Message, ReturnCode = 400 };
            }
            var bytes = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(body));
            context.Response.StatusCode = (int)status;
            context.Response.ContentType = "application/json";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        private bool Authorized(HttpListenerRequest request)
        {
            string header = request.Headers["Authorization"] ?? "";
            return header.StartsWith("Bearer ") && tokens.Contains(header.Substring(7));
        }

        private string NewToken()
        {
            string token = Guid.NewGuid().ToString("N");
            tokens.Add(token);
            return token;
        }

        private static object Refuse(ref HttpStatusCode status)
        {
            status = HttpStatusCode.Unauthorized;
            return new { status = 401, error = "Unauthorized", Message = "Unauthorized", ReturnCode = 401 };
        }

        private static object Missing(string what, ref HttpStatusCode status)
        {
            status = HttpStatusCode.NotFound;
            return new { status = 404, error = "Not found: " + what, Message = "Not found: " + what, ReturnCode = 404, DisplayMessage = "Not found: " + what };
        }

        /// <summary>The application's signed token request (HMAC signature and its timestamp in headers).</summary>
        private object SignIn(HttpListenerRequest request, ref HttpStatusCode status)
        {
            if (string.IsNullOrEmpty(request.Headers["x-request-signature"]) || string.IsNullOrEmpty(request.Headers["x-request-signature-timestamp"]))
            {
                status = HttpStatusCode.Unauthorized;
                return new { code = 401, error = "The request is not signed." };
            }
            return new { code = 200, token = NewToken() };
        }

        private object Current(HttpListenerRequest request, string route, string json, ref HttpStatusCode status)
        {
            string merchantId = request.QueryString["merchantId"], payerId = request.QueryString["payerId"];
            switch (request.HttpMethod + " " + route)
            {
                case "GET get_unsynced_transactions":
                    return new { code = 200, unsyncedTransactions = Transactions.Where(t => t.merchantId == merchantId && !t.isPmSynced).ToList() };
                case "POST set_transaction_synced_flag":
                    var flag = JObject.Parse(json);
                    var synced = Transactions.FirstOrDefault(t => t.transactionId == (string)flag["transactionId"] && t.merchantId == (string)flag["merchantId"]);
                    if (synced == null)
                        return Missing("transaction " + flag["transactionId"], ref status);
                    synced.isPmSynced = true;
                    return new { code = 200 };
                case "GET get_transaction_status":
                    var transaction = Transactions.FirstOrDefault(t => t.transactionId == request.QueryString["transactionId"]);
                    if (transaction == null)
                        return Missing("transaction " + request.QueryString["transactionId"], ref status);
                    return new
                    {
                        code = 200,
                        response = new
                        {
                            IsVoidable = true, IsRefundable = false, transaction.status, transaction.paymentMethodId, transaction.amount,
                            comfirmationNumber = transaction.confirmationNumber, transaction.transferSurcharge, transaction.surchargeFee,
                        }
                    };
                case "GET get_payment_method":
                    var method = PaymentMethods.FirstOrDefault(m => m.tokenId == request.QueryString["paymentMethodId"]);
                    if (method == null)
                        return Missing("payment method " + request.QueryString["paymentMethodId"], ref status);
                    return new { code = 200, paymentMethod = new { method.isBankAccount, dataValues = new { method.creditCardType, method.expiration } } };
                case "GET get_existing_paymentmethods":
                case "GET get_deleted_paymentmethods":
                    bool deleted = route == "get_deleted_paymentmethods";
                    return new { code = 200, paymentMethods = PaymentMethods.Where(m => m.payerId == payerId && m.merchantId == merchantId && m.Deleted == deleted).ToList() };
            }
            return Missing(route, ref status);
        }

        private object Legacy(HttpListenerRequest request, string route, ref HttpStatusCode status)
        {
            if (request.HttpMethod == "POST" && route == "authentication/token" || request.HttpMethod == "GET" && route == "authentication/refreshtoken")
                return new { ReturnCode = 0, Item = NewToken() };
            if (!Authorized(request))
                return Refuse(ref status);

            string[] parts = route.Split('/');
            string token = request.QueryString["payNowTokenId"] ?? "";
            PaidPayNow paid;
            PaidPayNows.TryGetValue(token, out paid);
            switch (request.HttpMethod + " " + parts[0])
            {
                case "GET get_paynow_payment_status":
                    var payments = new List<object>();
                    if (paid != null)
                    {
                        string receipt = JsonConvert.SerializeObject(new { AMOUNT = paid.AmountInCents.ToString(), PAYMENTMETHODTYPE = paid.PaymentMethodType });
                        payments.Add(new { Status = LegacyPaidStatus, paid.TransactionHistoryId, ReceiptEmailJson = receipt });
                    }
                    return new { ReturnCode = 0, Item = payments };
                case "GET get_paynow_history":
                    var events = paid == null ? new object[0] : new object[] { new { EventType = "Payment", EventStatus = "Success", EventMessage = "Payment received", DateTime = paid.PaidAt } };
                    return new { ReturnCode = 0, Item = new { Status = paid == null ? "Unpaid" : LegacyPaidStatus, PayNowHistoryEventList = events } };
                case "GET paymentschedule":
                    return LegacySchedule(parts, ref status);
            }
            return Missing(route, ref status);
        }

        /// <summary>paymentSchedule/successfulPayments/{id}, /scheduleStatus/{id}, /failingPayments/{profile}/{id}, /failedPayments/{profile}/{id}.</summary>
        private object LegacySchedule(string[] parts, ref HttpStatusCode status)
        {
            var schedule = parts.Length > 2 ? Schedules.FirstOrDefault(s => string.Equals(s.Identifier, parts[parts.Length - 1], StringComparison.OrdinalIgnoreCase)) : null;
            if (schedule == null)
                return Missing("payment schedule " + string.Join("/", parts), ref status);
            switch (parts[1])
            {
                case "successfulpayments":
                    return new { ReturnCode = 0, Item = new { ScheduledPaymentList = schedule.SuccessfulPayments } };
                case "failingpayments":
                case "failedpayments":
                    return new { ReturnCode = 0, Item = new { ScheduledPaymentList = new object[0] } };
                case "schedulestatus":
                    return new
                    {
                        ReturnCode = 0,
                        Item = new
                        {
                            PaymentSchedule = new { schedule.Identifier, schedule.LastPaymentDate, schedule.NumberOfPayments, schedule.TotalAmount, schedule.PaymentAmount },
                            PaymentScheduleStatus = new
                            {
                                schedule.Identifier, schedule.Status, schedule.NumberOfPayments, schedule.TotalAmount, schedule.PaymentAmount, schedule.LastPaymentDate,
                                schedule.NextScheduledPaymentDate, SuccessfulPaymentsCount = schedule.SuccessfulPayments.Count,
                                TotalAmountPaid = schedule.SuccessfulPayments.Sum(p => p.PaymentAmount),
                            }
                        }
                    };
            }
            return Missing(string.Join("/", parts), ref status);
        }
    }
}
