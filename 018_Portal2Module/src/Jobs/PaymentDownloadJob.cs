/*
 * Runs a recurring job that takes new payment applications from the firm portal, records each one
 * locally against its invoice, uploads the updated invoice and its report back to the portal, and
 * tells connected OTW clients to refresh. Start builds the job through the factory. The job runs
 * JobTask only when the next run time has passed and the portal is authenticated, and after each
 * run it either reschedules itself or drops the job if it was cancelled. JobTask takes the shared
 * processing pause, and the result handler releases it through _holdsPause. Start must run before
 * Stop, because Stop cancels the job reference that Start sets.
 */
using Common.Logging;
using LinqLayer;
using AlneBex.Client.Transport;
using AlneBex.Jobs;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Portal2Transport.ToClient;
using ReportsGenerator;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;

namespace Portal2.Module.Jobs
{
    public class PaymentDownloadJob
    {
        private readonly ILog _logger = null;
        private readonly Func<IJob> _jobFactory = null;
        private readonly ITransportListener _transportListener = null;
        /// <summary>
        /// Set by Start and cleared to null after a cancelled run; the result handler enqueues this
        /// same instance again for the next cycle.
        /// </summary>
        private IJob _paymentDownloadJob = null;
        private string _syncJobName = string.Empty;

        private readonly Stopwatch _runtimeTimer;
        /// <summary>
        /// Starts at Portal2Utility.nullDate and moves ten minutes past the end of each run that
        /// was not cancelled.
        /// </summary>
        private DateTime _nextJobRunTime;
        /// <summary>
        /// True only while this job holds the processing pause it set, so the result handler
        /// releases the pause just when JobTask took it, even if the work faulted partway through.
        /// </summary>
        private bool _holdsPause;

        public bool IsJobCurrentlyRunning { get; set; }
        public bool HasJobStarted { get; set; }

        public PaymentDownloadJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, ITransportListener transportListener)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _transportListener = transportListener;

            _runtimeTimer = new Stopwatch();
            _nextJobRunTime = Portal2Utility.nullDate;
            IsJobCurrentlyRunning = false;
            HasJobStarted = false;
            _syncJobName = "PaymentDownloadJob";
        }

        public void Start()
        {
            _logger.Trace($"[Portal 2] [{_syncJobName}] Creating portal 2 payment download job.");
            _paymentDownloadJob = _jobFactory.Invoke();
            _paymentDownloadJob.SetName(_syncJobName).ExecuteOnCondition(() =>
            {
                // The time test comes first, so the blocking authentication call is skipped by
                // short-circuit until the next run time is reached.
                var result = DateTime.Now >= _nextJobRunTime && Manager.Instance.IsPortal2Authenticated().GetAwaiter().GetResult();

                if (result)
                {
                    _logger.Trace($"[Portal 2] [{_syncJobName}] Condition for portal 2 payment download job is true. Job will start to run.");
                }

                return result;
            }).SetWork(new Action(this.JobTask)).OnFaulted(task =>
            {
                _logger.Debug($"[Portal 2] [{_syncJobName}] Portal 2 payment download job faulted unexpectedly.", task.Exception);
            }).OnAnyResult(task =>
            {
                // Clears the running flag and releases the pause before choosing between dropping
                // the job and rescheduling it.
                IsJobCurrentlyRunning = false;
                if (_holdsPause)
                {
                    _holdsPause = false;
                    ProcessorBase.SetPauseStatus(false);
                }

                if (_paymentDownloadJob.Canceled)
                {
                    _logger.Trace($"[Portal 2] [{_syncJobName}] Canceling portal 2 payment download job.");

                    HasJobStarted = false;
                    _paymentDownloadJob = null;
                }
                else
                {
                    // The delay counts from the end of the run, not its start: a run ending at
                    // 14:03 keeps the condition false until 14:13.
                    _nextJobRunTime = DateTime.Now.AddMinutes(10);

                    _logger.Trace($"[Portal 2] [{_syncJobName}] Next job run time is at {_nextJobRunTime.ToString()} local time.");
                    _logger.Trace($"[Portal 2] [{_syncJobName}] Enqueuing portal 2 payment download job.");

                    _paymentDownloadJob.Enqueue();

                }
            }).OnCompleted(task =>
            {
                _logger.Trace($"[Portal 2] [{_syncJobName}] Portal 2 payment download job completed.");
            }).OnCanceled(task =>
            {
                _logger.Trace($"[Portal 2] [{_syncJobName}] Canceling Portal 2 payment download job.");
            }).Enqueue();

            HasJobStarted = true;
        }

        public void Stop()
        {
            _logger.Trace($"[Portal 2] [{_syncJobName}] Cancel Requested.");
            _paymentDownloadJob.Cancel();
        }

        public void JobTask()
        {
            // When processing is already paused, this defers to PauseProcessingWhereRequired
            // before the job sets the pause itself.
            if (ProcessorBase.IsProcessingPaused)
            {
                ProcessorBase.PauseProcessingWhereRequired();
            }

            ProcessorBase.SetPauseStatus(true);
            // Set only after the pause is taken, so the result handler never releases a pause this
            // job did not set.
            _holdsPause = true;

            _logger.Trace($"[Portal 2] [{_syncJobName}] Starting portal 2 payment download job.");

            IsJobCurrentlyRunning = true;
            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            List<int> invoiceIDs = new List<int>();
            List<int> paymentIDs = new List<int>();

            _logger.Trace($"[Portal 2] [{_syncJobName}] Getting new payment applications from firm portal.");
            List<PortalPaymentUtility.PortalPayment> paymentApplications = Manager.Instance.GetNewPaymentApplications();

            foreach (PortalPaymentUtility.PortalPayment payment in paymentApplications)
            {
                // Each payment gets its own try, so a failure is logged and skipped while the rest
                // still run.
                try
                {
                    _logger.Trace($"[Portal 2] [{_syncJobName}] Getting assocaited invoice for payment with portal 2 ID = {payment.Id}.");
                    LinqLayer.Invoice invoice = PortalPaymentUtility.GetInvoiceFromPortalID(payment.IsPortal2Payment, payment.InvoiceId);

                    int paymentID = PortalPaymentUtility.CreateOTPayment(payment, new List<LinqLayer.Invoice>() { invoice });
                    _logger.Trace($"[Portal 2] [{_syncJobName}] Created new payment application with portal 2 ID = {paymentID}");

                    _logger.Trace($"[Portal 2] [{_syncJobName}] Updating assocaited invoice to the firm portal.");
                    // The invoice is reloaded after CreateOTPayment, so the upload and report use
                    // the invoice as it stands once the payment exists.
                    invoice = PortalPaymentUtility.GetInvoiceFromPortalID(payment.IsPortal2Payment, payment.InvoiceId);
                    Manager.Instance.UpdateInvoiceAndPDF(invoice, ReportGenerator.GetReportStream(invoice));

                    _logger.Trace($"[Portal 2] [{_syncJobName}] Updated invoice with portal 2 ID = {invoice.Portal2ID}");

                    // IDs are recorded only when every step succeeds, so a payment created before
                    // a failed upload is not listed in the refresh message.
                    invoiceIDs.Add(invoice.InvoiceID);
                    paymentIDs.Add(paymentID);
                }
                catch(Exception ex)
                {
                    _logger.Debug($"[Portal 2] [{_syncJobName}] Failed to get an associated invoice, create a new OT payment, or upload the invoice for applicatin with portal 2 ID = {payment.Id}", ex);
                }
            }

            // Both lists grow together, so this is true once at least one payment went through
            // fully.
            if (invoiceIDs.Any() || paymentIDs.Any())
            {
                _logger.Trace($"[Portal 2] [{_syncJobName}] Sending refresh message to all connected OTW clients.");
                // The refresh is enqueued on a background task, so JobTask does not wait for it;
                // the lists are not changed after this point.
                Task.Run(() =>
                {
                    _transportListener.EnqueueMessage(new TransportMessage<RefreshOTInvoicesAndPaymentsMessage>
                    {
                        To = TransportClientType.OTW,
                        RespondBackTo = Guid.Empty,
                        Message = new RefreshOTInvoicesAndPaymentsMessage()
                        {
                            InvoiceIDs = invoiceIDs,
                            PaymentIDs = paymentIDs
                        }
                    });
                });
            }

            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;

            _logger.Trace($"[Portal 2] [{_syncJobName}] Portal 2 payment download job finished. Elapsed Runtime [{_runtimeTimer.Elapsed}]");

        }
    }
}
