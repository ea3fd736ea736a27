/*
 * Polls for invoices that have a PayNow token, are not marked paid and have no APX PayNow link.
 * For each one it asks the external PayNow service whether the invoice is paid, and records a
 * local payment for each one that is. Start builds a self-repeating job through the injected
 * factory: its condition compares the clock with _nextJobRunTime, its work is JobTask, and after
 * each run that was not canceled it schedules the next run ten minutes later and enqueues itself
 * again. StartNow moves the next run time into the past, and Stop cancels the job. For invoices
 * linked to Portal 2, the payment application and a regenerated invoice PDF are also uploaded, and
 * the IDs touched in a run go to connected clients in one refresh message.
 */
using Common.Logging;
using LinqLayer;
using AlneBex.DAL.Repositories;
using AlneBex.Jobs;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Portal2Transport.ToClient;
using AlneBex.Client.Transport;
using ReportsGenerator;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;

namespace Portal2.Module.Jobs
{
    public class OldPayNowDownloadJob
    {
        /// <summary>
        /// Set true at the start of JobTask and false at its end, and also cleared by the
        /// any-result handler after every run.
        /// </summary>
        public bool IsJobCurrentlyRunning{ get; set; }
        /// <summary>
        /// Becomes true once Start has enqueued the job, and false again only when a canceled run
        /// reaches the any-result handler.
        /// </summary>
        public bool HasJobStarted { get; set; }
        private readonly Stopwatch _runtimeTimer;
        /// <summary>
        /// Compared with DateTime.Now in the job condition; it starts at Portal2Utility.nullDate
        /// and is moved only by the any-result handler and by StartNow.
        /// </summary>
        private DateTime _nextJobRunTime;
        private readonly ILog _logger;
        private readonly Func<IJob> _jobFactory;
        private readonly Func<IInvoiceRepository> _invoiceRepositoryFactory;
        private readonly Func<IPaymentInvoiceRepository> _paymentInvoiceRepository;
        private readonly Func<IRetainerRequestRepository> _retainerRequestRepository;
        private readonly ITransportListener _transportListener;

        /// <summary>
        /// Null until Start runs, and set back to null when a canceled run finishes, so Start must
        /// be called again to resume polling.
        /// </summary>
        private IJob _payNowDownloadJob = null;
        private string _syncJobName = string.Empty;

        private const string APXRecurringNullDate = "1900-01-01";

        public OldPayNowDownloadJob(
            ILoggerFactoryAdapter loggerFactory,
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
            _syncJobName = "OldPayNowDownloadJob";
        }

        public void Start()
        {
            _logger.Trace(string.Format("[{0}] Creating APX 1.0 PayNow download job.", _syncJobName));
            // Each call to Start creates a fresh job instance from the factory rather than reusing
            // an earlier one.
            _payNowDownloadJob = _jobFactory();
            _payNowDownloadJob
                .SetName(_syncJobName)
                .ExecuteOnCondition(() =>
                {
                    // Uses local time on both sides; if a run ends at 10:00, the next run time is
                    // 10:10 and this returns false until the clock reaches 10:10.
                    var result = DateTime.Now >= _nextJobRunTime;
                    if (result)
                    {
                        _logger.Trace(string.Format("[{0}] Condition for APX 1.0 PayNow download job is true. Job will start to run.", _syncJobName));
                    }
                    return result;
                })
                .SetWork(() => JobTask())
                .OnFaulted(task =>
                {
                    _logger.Debug(string.Format("[{0}] APX 1.0 PayNow download job faulted unexpectedly.", _syncJobName), task.Exception);
                })
                .OnAnyResult(task =>
                {
                    // Runs after every outcome (fault, completion or cancel), so the running flag
                    // is cleared even if JobTask threw before reaching its own reset.
                    IsJobCurrentlyRunning = false;

                    // A canceled job is not enqueued again and its reference is dropped, which
                    // ends the polling loop.
                    if (_payNowDownloadJob.Canceled)
                    {
                        _logger.Trace(string.Format("[{0}] Canceling APX 1.0 PayNow download job.", _syncJobName));
                        HasJobStarted = false;
                        _payNowDownloadJob = null;

                        return;
                    }

                    // The interval counts from the end of a run: a run starting at 10:00 and
                    // taking 3 minutes sets the next run to 10:13.
                    _nextJobRunTime = DateTime.Now.AddMinutes(10);

                    _logger.Trace(string.Format("[{0}] Next job run time is at {1} local time.", _syncJobName, _nextJobRunTime.ToString()));

                    _logger.Trace(string.Format("[{0}] Enqueuing APX 1.0 PayNow download job.", _syncJobName));
                    // Enqueuing the same instance again, together with the time condition, is what
                    // makes the job poll repeatedly.
                    _payNowDownloadJob.Enqueue();
                })
                .OnCompleted(task =>
                {
                    _logger.Trace(string.Format("[{0}] APX 1.0 PayNow download job completed.", _syncJobName));
                })
                .OnCanceled(task =>
                {
                    _logger.Trace(string.Format("[{0}] Canceling APX 1.0 PayNow download job.", _syncJobName));
                })
                .Enqueue();

            // Set as soon as the job is queued, before any run has taken place.
            HasJobStarted = true;
        }

        public void Stop()
        {
            _logger.Trace(string.Format("[APX 1.0 PayNow] [{0}] Cancel Requested.", _syncJobName));
            _payNowDownloadJob.Cancel();
        }

        public void StartNow()
        {
            // Thirty seconds in the past makes DateTime.Now >= _nextJobRunTime true at the next
            // condition check, without touching the job itself.
            _nextJobRunTime = DateTime.Now.AddSeconds(-30);
        }

        public void JobTask()
        {
            _logger.Trace(string.Format("[APX 1.0 PayNow] [{0}] Starting PayNow download job.", _syncJobName));

            IsJobCurrentlyRunning = true;
            // Reset before Start so the logged elapsed time covers only this run.
            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            // Filled in pairs: each invoice ID is added together with the payment ID created for
            // it in the same step.
            var invoiceIDs = new List<int>();
            var paymentIDs = new List<int>();

            using (var invoiceRepo = _invoiceRepositoryFactory())
            using (var paymentInvoiceRepo = _paymentInvoiceRepository())
            {
                _logger.Trace("[PayNow] [" + _syncJobName + "] Getting paynow invoices from the DB.");
                // Both a null paid flag and an explicit false count as unpaid; an empty or null
                // token excludes the invoice.
                var invoices = invoiceRepo.Get(x => x.tblInvoices.Where(y => y.fldPayNowToken != null && y.fldPayNowToken != string.Empty
                                                                && (y.fldPayNowIsPaid == null || (y.fldPayNowIsPaid.HasValue && y.fldPayNowIsPaid.Value == false)))).ToList();

                var newPaymentInvoiceID = 0;
                var newPaymentID = 0;

                // Applied in memory after the query, so invoices that already have an APX PayNow
                // link are skipped.
                foreach (var invoice in invoices.Where(x => string.IsNullOrEmpty(x.APXPayNowLink)))
                {
                    // A new PayNow client is created and disposed for each invoice.
                    using (var apxPayNow = new LinqLayer.APXPayNow())
                    {
                        // The try sits inside the loop, so one invoice's failure is logged and the
                        // loop moves on. A payment created before a later Portal 2 step fails
                        // stays recorded, with its IDs already in the lists.
                        try
                        {
                            _logger.Trace("[PayNow] [" + _syncJobName + "] Checking paynow status from Vantage APX.");
                            if (apxPayNow.OldIsPaid(invoice.PayNowToken))
                            {
                                var paymentStatusResponse = apxPayNow.OldGetPaymentStatus(invoice.PayNowToken);
                                var paymentHistoryResponse = apxPayNow.OldGetPaymentHistory(invoice.PayNowToken);

                                _logger.Trace("[PayNow] [" + _syncJobName + "] Vantage paynow is paid. Creating OTW payment.");
                                // Uses only the first item of the status response together with
                                // the full history; the returned pair is (payment-invoice ID,
                                // payment ID).
                                var invoiceAndPaymentIDs = invoiceRepo.OldPayNowCreatePayment(invoice, paymentStatusResponse.Item[0], paymentHistoryResponse);

                                newPaymentInvoiceID = invoiceAndPaymentIDs.Item1;
                                newPaymentID = invoiceAndPaymentIDs.Item2;

                                _logger.Trace(string.Format("[PayNow] [{0}] PayNow payment created for invoice with ID = {1}", _syncJobName, invoice.InvoiceID));

                                invoiceIDs.Add(invoice.InvoiceID);
                                paymentIDs.Add(newPaymentID);

                                // Only invoices with a non-zero Portal2ID go through the Portal 2
                                // upload; the rest are recorded locally only.
                                if (invoice.Portal2ID != 0)
                                {
                                    _logger.Trace("[PayNow] [" + _syncJobName + "] Creating payment and updating the assocaited invoice on portal 2.");
                                    // Reloads the payment-invoice row that was just created, using
                                    // the ID returned by OldPayNowCreatePayment.
                                    var paymentInvoice = paymentInvoiceRepo.Get(x => x.tblPaymentInvoices.Where(y => y.fldPaymentInvoiceID == newPaymentInvoiceID)).FirstOrDefault();
                                    Manager.Instance.UploadPaymentApplication(paymentInvoice, invoice.Portal2ID);

                                    // Saved only after the upload call returns; if the upload
                                    // throws, the catch skips both this save and the invoice
                                    // update.
                                    paymentInvoiceRepo.Save(paymentInvoice);

                                    _logger.Trace(string.Format("[PayNow] [{0}] Created portal 2 payment application for invoice with ID = {1}", _syncJobName, invoice.InvoiceID));

                                    // Reads the invoice again by its Portal2ID, so the PDF is
                                    // built from the state after the payment was created rather
                                    // than from the copy loaded before the loop.
                                    var latestInvoice = invoiceRepo.Get(x => x.tblInvoices.Where(y => y.Portal2ID == invoice.Portal2ID)).FirstOrDefault();
                                    Manager.Instance.UpdateInvoiceAndPDF(latestInvoice, ReportGenerator.GetReportStream(latestInvoice));

                                    _logger.Trace(string.Format("[PayNow] [{0}] Updated invoice with portal 2 ID = {1}", _syncJobName, invoice.Portal2ID));
                                }
                            }
                            else
                            {
                                _logger.Trace(string.Format("[PayNow] [{0}] PayNow status is still unpaid for invoice with ID = {1}", _syncJobName, invoice.InvoiceID));
                            }
                        }
                        catch (Exception e)
                        {
                            _logger.Debug(string.Format("[PayNow] [{0}] Failed to create paynow payment or upload the new application to portal 2 or update the invoice to portal 2 for invoice with ID = {1}", _syncJobName, invoice.InvoiceID), e);
                        }
                    }
                }
            }

            // The two lists grow together, so this is true exactly when at least one payment was
            // created in this run.
            if (invoiceIDs.Any() || paymentIDs.Any())
            {
                _logger.Trace("[PayNow] [" + _syncJobName + "] Sending refresh messages to all connected OTW clients.");
                // Sent on a thread-pool task so JobTask does not wait for the enqueue; the lists
                // are not changed after this point.
                Task.Run(() =>
                {
                    _transportListener.EnqueueMessage(new TransportMessage<RefreshOTInvoicesAndPaymentsMessage>
                        {
                            To = TransportClientType.ConnectOTWatcherClient,
                            RespondBackTo = Guid.Empty,
                            Message = new RefreshOTInvoicesAndPaymentsMessage
                            {
                                InvoiceIDs = invoiceIDs,
                                PaymentIDs = paymentIDs
                            }
                        });
                });
            }

            _runtimeTimer.Stop();
            // Also cleared in the any-result handler, which covers runs that throw before reaching
            // this line.
            IsJobCurrentlyRunning = false;
            _logger.Trace(string.Format("[APX 1.0 Recurring Payments] [{0}] Recurring payment download job finished. Elapsed Runtime [{1}]", _syncJobName, _runtimeTimer.Elapsed));
        }
    }
}
