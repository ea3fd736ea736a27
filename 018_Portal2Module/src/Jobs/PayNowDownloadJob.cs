/*
 * Runs a repeating background job that checks each invoice holding a live, unpaid PayNow token and
 * records a payment for every one that APXPayNow reports as paid. Start builds one job from the
 * factory. Its run condition compares the clock with _nextJobRunTime. After any run that was not
 * canceled, the time moves ten minutes ahead and the same job is enqueued again, so it loops until
 * Stop cancels it. StartNow moves that time into the past so the next check passes. JobTask does
 * the work: it creates payments, pushes payment applications and refreshed invoice PDFs for
 * invoices linked to Portal 2, then sends one refresh message listing the affected IDs.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;
using Common.Logging;
using LinqLayer;
using AlneBex.DAL.Repositories;
using AlneBex.Jobs;
using AlneBex.Client.Transport;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Portal2Transport.ToClient;
using ReportsGenerator;

namespace Portal2.Module.Jobs
{
    /// <summary>
    /// This job is to check the PayNow payment status for each invoices which have the PayNow token from OT
    /// </summary>
    public class PayNowDownloadJob
    {
        /// <summary>
        /// Used only to time each JobTask run for the final log line; it is reset at the start of
        /// every run.
        /// </summary>
        private readonly Stopwatch _runtimeTimer;
        /// <summary>
        /// The run condition compares this with DateTime.Now. It moves ten minutes ahead after each
        /// non-canceled run and 30 seconds into the past in StartNow.
        /// </summary>
        private DateTime _nextJobRunTime;

        /// <summary>
        /// Set to true on entering JobTask. Cleared at the end of JobTask and again in the
        /// OnAnyResult callback.
        /// </summary>
        public bool IsJobCurrentlyRunning { get; set; }
        /// <summary>
        /// Becomes true once Start has enqueued the job, and goes back to false only after a
        /// canceled run.
        /// </summary>
        public bool HasJobStarted { get; set; }

        private readonly ILog _logger = null;
        /// <summary>
        /// Each factory is called fresh, so every run opens its own repositories and disposes them
        /// when the run ends.
        /// </summary>
        private readonly Func<IJob> _jobFactory = null;
        private readonly Func<IInvoiceRepository> _invoiceRepositoryFactory = null;
        private readonly Func<IPaymentInvoiceRepository> _paymentInvoiceRepository = null;
        private readonly ITransportListener _transportListener = null;

        /// <summary>
        /// The single job instance. Stop calls Cancel on it, so Start must have run first. It is
        /// set to null after a canceled run.
        /// </summary>
        private IJob _payNowDownloadJob = null;
        private string _syncJobName = string.Empty;

        public PayNowDownloadJob(ILoggerFactoryAdapter loggerFactory,
                                 Func<IJob> jobFactory,
                                 Func<IInvoiceRepository> invoiceRepositoryFactory,
                                 Func<IPaymentInvoiceRepository> paymentInvoiceRepository,
                                 ITransportListener transportListener)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _invoiceRepositoryFactory = invoiceRepositoryFactory;
            _paymentInvoiceRepository = paymentInvoiceRepository;
            _transportListener = transportListener;

            _runtimeTimer = new Stopwatch();
            _nextJobRunTime = Portal2Utility.nullDate;
            IsJobCurrentlyRunning = false;
            HasJobStarted = false;
            _syncJobName = "PayNowDownloadJob";
        }

        public void Start()
        {
            _logger.Trace(string.Format("[{0}] Creating PayNow download job.", _syncJobName));

            // Every call to Start builds a new job from the factory.
            _payNowDownloadJob = _jobFactory();

            _payNowDownloadJob
                .SetName(_syncJobName)
                .ExecuteOnCondition(() =>
                {
                    // For example, if the last run ended at 09:00, the next run time is 09:10. A
                    // check at 09:05 returns false and a check at 09:10 returns true.
                    bool result = DateTime.Now >= _nextJobRunTime;

                    if (result)
                    {
                        _logger.Trace(string.Format("[{0}] Condition for PayNow download job is true. Job will start to run.", _syncJobName));
                    }

                    return result;
                })
                .SetWork(() => JobTask())
                .OnFaulted((task) =>
                {
                    _logger.Debug(string.Format("[{0}] PayNow download job faulted unexpectedly.", _syncJobName), task.Exception);
                })
                .OnAnyResult((task) =>
                {
                    IsJobCurrentlyRunning = false;

                    // On cancellation the job is dropped and not enqueued again, so polling
                    // resumes only through another call to Start.
                    if (_payNowDownloadJob.Canceled)
                    {
                        _logger.Trace(string.Format("[{0}] Canceling PayNow download job.", _syncJobName));

                        HasJobStarted = false;
                        _payNowDownloadJob = null;
                    }
                    else
                    {
                        // The interval is counted from when a run ends, not when it begins. A run
                        // from 09:00 to 09:02 is followed by one at 09:12 at the earliest.
                        _nextJobRunTime = DateTime.Now.AddMinutes(10);

                        _logger.Trace(string.Format("[{0}] Next job run time is at {1} local time.", _syncJobName, _nextJobRunTime.ToString()));

                        _logger.Trace(string.Format("[{0}] Enqueuing PayNow download job.", _syncJobName));
                        // Enqueuing the same instance again is what keeps the job repeating.
                        _payNowDownloadJob.Enqueue();
                    }
                })
                .OnCompleted((task) =>
                {
                    _logger.Trace(string.Format("[{0}] PayNow download job completed.", _syncJobName));
                })
                .OnCanceled((task) =>
                {
                    _logger.Trace(string.Format("[{0}] Canceling PayNow download job.", _syncJobName));
                })
                .Enqueue();

            HasJobStarted = true;
        }

        public void Stop()
        {
            _logger.Trace(string.Format("[Portal 2] [{0}] Cancel Requested.", _syncJobName));

            // This only requests cancellation. The OnAnyResult callback sees Canceled and performs
            // the cleanup.
            _payNowDownloadJob.Cancel();
        }

        public void StartNow()
        {
            // Setting the time 30 seconds in the past makes the condition true the next time it is
            // evaluated, without waiting out the ten-minute interval.
            _nextJobRunTime = DateTime.Now.AddSeconds(-30);
        }

        public void JobTask()
        {
            _logger.Trace(string.Format("[Portal 2] [{0}] Starting portal 2 payment download job.", _syncJobName));

            IsJobCurrentlyRunning = true;
            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            // These two lists collect IDs only for invoices paid during this run. Each success
            // adds one entry to both lists.
            var invoiceIDs = new List<int>();
            var paymentIDs = new List<int>();
            using (IInvoiceRepository invoiceRepository = _invoiceRepositoryFactory())
            {
                using (IPaymentInvoiceRepository paymentInvoiceRepository = _paymentInvoiceRepository())
                {
                    // Candidates have a non-empty token, an expiry later than now, and a paid flag
                    // that is null or false. Invoices with expired tokens are never checked again.
                    var invoices = invoiceRepository.Get(x => x.tblInvoices.Where(y => y.fldPayNowToken != null && y.fldPayNowToken != string.Empty &&
                                                                                       y.fldPayNowExpiryDate > DateTime.Now &&
                                                                                      (y.fldPayNowIsPaid == null || (y.fldPayNowIsPaid.HasValue && y.fldPayNowIsPaid.Value == false)))).ToList();
                    foreach (var invoice in invoices)
                    {
                        // Each invoice has its own try block, so a failure is logged and the loop
                        // moves on to the next invoice.
                        try
                        {
                            _logger.Trace(string.Format("[Portal 2] [{0}] Checking PayNow status for invoice with ID = {1}", _syncJobName, invoice.InvoiceID));

                            var apxPayNow = new APXPayNow();
                            // The status and history are fetched only when the token reports as
                            // paid. Unpaid invoices are picked up again on a later run.
                            if (apxPayNow.OldIsPaid(invoice.PayNowToken))
                            {
                                var statusResponse = apxPayNow.OldGetPaymentStatus(invoice.PayNowToken);
                                var paymentHistory = apxPayNow.OldGetPaymentHistory(invoice.PayNowToken);
                                int newPaymentInvoiceID;
                                int newPaymentID;

                                (newPaymentInvoiceID, newPaymentID) = invoiceRepository.OldPayNowCreatePayment(invoice, statusResponse.Item.FirstOrDefault(), paymentHistory);

                                _logger.Trace(string.Format("[Portal 2] [{0}] PayNow payment created for invoice with ID = {1}", _syncJobName, invoice.InvoiceID));

                                // Create the payment application in portal 2 after the OT's payment and invoice transaction is done
                                if (invoice.Portal2ID != 0)
                                {
                                    // Reloads the payment-invoice row that was just created, using
                                    // the returned ID, and saves it after the upload.
                                    var paymentInvoice = paymentInvoiceRepository.Get(x => x.tblPaymentInvoices.Where(y => y.fldPaymentInvoiceID == newPaymentInvoiceID)).FirstOrDefault();
                                    Manager.Instance.UploadPaymentApplication(paymentInvoice, invoice.Portal2ID);
                                    paymentInvoiceRepository.Save(paymentInvoice);

                                    _logger.Trace(string.Format("[Portal 2] [{0}] Created portal 2 payment application for invoice with ID = {1}", _syncJobName, invoice.InvoiceID));

                                    // Reloads the invoice by its Portal2ID so the uploaded PDF is
                                    // generated from the current row.
                                    var invoiceToUpdate = invoiceRepository.Get(x => x.tblInvoices.Where(y => y.Portal2ID == (long)invoice.Portal2ID)).FirstOrDefault();
                                    Manager.Instance.UpdateInvoiceAndPDF(invoiceToUpdate, ReportGenerator.GetReportStream(invoiceToUpdate));

                                    _logger.Trace(string.Format("[Portal 2] [{0}] Updated invoice with portal 2 ID = {1}", _syncJobName, invoice.Portal2ID));
                                }

                                // Reached only when every earlier step succeeded. If an exception
                                // occurs after the payment is created, the payment remains but its
                                // IDs are left out of the refresh message.
                                invoiceIDs.Add(invoice.InvoiceID);
                                paymentIDs.Add(newPaymentID);
                            }
                            else
                            {
                                _logger.Trace(string.Format("[Portal 2] [{0}] PayNow status is still unpaid for invoice with ID = {1}", _syncJobName, invoice.InvoiceID));
                            }
                        }
                        catch (Exception ex)
                        {
                            _logger.Debug(string.Format("[Portal 2] [{0}] Failed to create paynow payment or upload the new application to portal 2 or update the invoice to portal 2 for invoice with ID = {1}", _syncJobName, invoice.InvoiceID), ex);
                        }
                    }
                }
            }

            // The lists always have the same length, so this is true exactly when at least one
            // invoice was paid this run.
            if (invoiceIDs.Any() || paymentIDs.Any())
            {
                // The message is enqueued on a separate task that is not awaited, so JobTask
                // finishes without waiting for it. The lists are not changed after this point.
                Task.Run(() =>
                    _transportListener.EnqueueMessage(new TransportMessage<RefreshOTInvoicesAndPaymentsMessage>()
                    {
                        To = TransportClientType.NewTransport,
                        RespondBackTo = Guid.Empty,
                        Message = new RefreshOTInvoicesAndPaymentsMessage { InvoiceIDs = invoiceIDs, PaymentIDs = paymentIDs }
                    })
                );
            }

            // The elapsed time covers querying, PayNow calls and uploads, but not the enqueuing of
            // the message.
            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;
            _logger.Trace(string.Format("[Portal 2] [{0}] Portal 2 PayNow download job finished. Elapsed Runtime [{1}]", _syncJobName, _runtimeTimer.Elapsed));
        }
    }
}
