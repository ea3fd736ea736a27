/*
 * Starts, triggers on demand and stops the background download and sync jobs for the portal and
 * APX payment features. The constructor stores the logger factory, job factory, transport
 * listener, document manager and repository factories, and it configures the optimization profile.
 * StartAllJobs builds each job from those and keeps it in a field. Which jobs exist depends on the
 * portal flag, the cached APXEnabled flag, and whether legacy schedules or PayNow invoices are
 * found at start. The Run methods fire an existing job at once, and StopAllJobs stops every held
 * job and clears its field, so these fields are the state shared between calls.
 */
using System;
using System.Linq;
using System.Linq.Expressions;
using Common.Logging;
using LinqLayer;
using AlneBex.Client.Transport;
using AlneBex.Client.Transport.Transporters;
using AlneBex.DAL.Optimizations;
using AlneBex.DAL.Repositories;
using AlneBex.DMS;
using AlneBex.Jobs;

namespace Portal2.Module.Jobs
{
    public class Portal2JobScheduler : IPortal2JobScheduler
    {
        /// <summary>
        /// Passed to every job constructor; the scheduler never calls it itself.
        /// </summary>
        private readonly Func<IJob> _jobFactory;

        /// <summary>
        /// Each job field stays null until StartAllJobs creates that job, and StopAllJobs sets it
        /// back to null; the Run methods read null as "no job to trigger".
        /// </summary>
        private DocumentDownloadJob _documentDownloadJob;
        private PaymentDownloadJob _paymentDownloadJob;
        private UnsyncedPaymentDownload _unsyncedPaymentDownload;
        private PaymentMethodDownloadJob _paymentMethodDownloadJob;
        private OldRecurringPaymentDownloadJob _oldRecurringPaymentDownloadJob;
        /// <summary>
        /// A private auto-property rather than a field; it is configured once in the constructor
        /// and later handed only to the unsynced payment job.
        /// </summary>
        private IOptimizationProfile _paymentInoivceOptimization { get; set; }
        private APXPaymentMethodSyncJob _apxPaymentMethodSyncJob;
        private OldPayNowDownloadJob _oldPayNowDownloadJob;

        private readonly ILoggerFactoryAdapter _loggerFactory = null;
        private readonly ILog _logger = null;
        private readonly ITransportListener _transportListener = null;
        private readonly IDocManager _docManager = null;
        private readonly Func<IContactRepository> _contactFactory = null;
        private readonly Func<IInvoiceRepository> _invoiceRepositoryFactory = null;
        private readonly Func<IPaymentInvoiceRepository> _paymentInvoiceRepository = null;
        private readonly Func<IAPXPaymentMethodRepository> _apxPaymentMethodRepository = null;
        private readonly Func<IAPXRecurringPaymentScheduleRepository> _apxRecurringPaymentScheduleRepositoryFactory = null;
        private readonly Func<IPaymentRepository> _paymentRepositoryFactory = null;
        private readonly Func<IRetainerRequestRepository> _retainerRequestRepository = null;

        public Portal2JobScheduler(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, ITransportListener transportListener, IDocManager docManager,
            Func<IContactRepository> contactFactory, Func<IInvoiceRepository> invoiceRepositoryFactory, Func<IPaymentInvoiceRepository> paymentInvoiceRepository,
            Func<IAPXPaymentMethodRepository> apxPaymentMethodRepository, Func<IAPXRecurringPaymentScheduleRepository> apxRecurringPaymentScheduleRepositoryFactory, Func<IPaymentRepository> paymentRepositoryFactory,
            Func<IRetainerRequestRepository> retainerRequestRepository, IOptimizationProfile paymentInoivceOptimization
            )
        {
            _loggerFactory = loggerFactory;
            // The logger is named after the runtime type, so a subclass logs under its own name.
            _logger = loggerFactory.GetLogger(GetType());

            _jobFactory = jobFactory;

            _transportListener = transportListener;

            _docManager = docManager;

            _contactFactory = contactFactory;
            _invoiceRepositoryFactory = invoiceRepositoryFactory;
            _paymentInvoiceRepository = paymentInvoiceRepository;
            _apxPaymentMethodRepository = apxPaymentMethodRepository;
            _apxRecurringPaymentScheduleRepositoryFactory = apxRecurringPaymentScheduleRepositoryFactory;
            _paymentRepositoryFactory = paymentRepositoryFactory;
            _retainerRequestRepository = retainerRequestRepository;
            _paymentInoivceOptimization = paymentInoivceOptimization;
            // Registers tblInvoice's tblPaymentInvoices with the profile once, at construction, so
            // the profile is already set up whenever StartAllJobs passes it to
            // UnsyncedPaymentDownload. A null profile argument throws here.
            _paymentInoivceOptimization.Optimize<tblInvoice>(x => x.tblPaymentInvoices);
        }

        /// <summary>
        /// Call StopAllJobs before calling this again: each start replaces the field holding a job,
        /// and StopAllJobs only stops the job currently in the field.
        /// </summary>
        public void StartAllJobs()
        {
            // Portal jobs for documents, payments and payment methods; each is started immediately
            // after it is built.
            if (Manager.Instance.IsPortal2Enabled())
            {
                _logger.Trace("[Portal 2 Scheduler] Creating portal 2 download jobs.");

                // Document job
                _logger.Trace("[Portal 2 Scheduler] Creating document download job.");
                _documentDownloadJob = new DocumentDownloadJob(_loggerFactory, _jobFactory, 
                    _docManager, _contactFactory, _transportListener);
                _documentDownloadJob.Start();

                // payment job
                _logger.Trace("[Portal 2 Scheduler] Creating payment download job.");
                _paymentDownloadJob = new PaymentDownloadJob(_loggerFactory, _jobFactory, 
                    _transportListener);
                _paymentDownloadJob.Start();

                // payment method job
                _logger.Trace("[Portal 2 Scheduler] Creating payment method download job.");
                _paymentMethodDownloadJob = new PaymentMethodDownloadJob(_loggerFactory, _jobFactory, 
                    _transportListener, _contactFactory, _apxPaymentMethodRepository);
                _paymentMethodDownloadJob.Start();
            }

            _logger.Trace("[Job Scheduler] Checking if APX is enabled.");
            // APX jobs are decided independently of the portal check above, so either group can
            // run without the other.
            if (MyCompany.get_Cache(0).MyCompany2.APXEnabled)
            {
                // unsynced payment job
                _logger.Trace("[Job Scheduler] Creating unsynced payment download job.");
                _unsyncedPaymentDownload = new UnsyncedPaymentDownload(_loggerFactory, _jobFactory,
                    _apxRecurringPaymentScheduleRepositoryFactory, _paymentRepositoryFactory,
                    _transportListener, _invoiceRepositoryFactory, _paymentInvoiceRepository, _retainerRequestRepository, _paymentInoivceOptimization);
                _unsyncedPaymentDownload.Start();


                //make sure if we already have unsynced payment we have payment api payment method aswell
                 _logger.Trace("[Job Scheduler] Creating payment method sync job.");
                // Created alongside the unsynced payment job whenever APX is enabled, with no
                // check on existing data.
                _apxPaymentMethodSyncJob = new APXPaymentMethodSyncJob(_loggerFactory,_jobFactory, _contactFactory,_apxPaymentMethodRepository,_transportListener);
                _apxPaymentMethodSyncJob.Start();

                _logger.Trace("[Job Scheduler] Checking if APX 1.0 recurring schedules exist.");
                // A null flag counts as false, and && binds tighter than ||. A schedule matches if
                // it is fully active and not migrated, or if it is suspended or pending suspension
                // and neither migrated nor failed in migration. For example, Completed=null,
                // Suspended=false and Migrated=null matches through the first branch.
                // Suspended=true with FailedMigration=true matches neither branch.
                var schedules = new APXRecurringPaymentScheduleManager(x => x.tblAPXRecurringPaymentSchedules.Where(
                    y => !(y.Completed ?? false) && !(y.Suspended ?? false) && !(y.SuspensionPending ?? false) && !(y.Expired ?? false) && !(y.Migrated ?? false) ||
                         ((y.Suspended ?? false) || (y.SuspensionPending ?? false)) && !(y.Migrated ?? false) && !(y.FailedMigration ?? false)));

                // The legacy recurring job is created only when at least one schedule matches. The
                // check runs once, at start, so schedules that appear later are not picked up
                // until jobs are stopped and started again.
                if (schedules.Any())
                {
                    // old recurring payment job
                    _logger.Trace("[Job Scheduler] Creating APX 1.0 recurring payment download job.");
                    _oldRecurringPaymentDownloadJob = new OldRecurringPaymentDownloadJob(_loggerFactory, _jobFactory,
                        _apxRecurringPaymentScheduleRepositoryFactory, _paymentRepositoryFactory, _transportListener);
                    _oldRecurringPaymentDownloadJob.Start();
                }

                _logger.Trace("[Job Scheduler] Checking if APX 1.0 PayNows exist.");
                // Matches invoices that have a PayNow token and no PayNowLink, and whose paid flag
                // is null or false. An invoice with fldPayNowIsPaid=true, or with a link already
                // set, is excluded.
                var paynows = new InvoiceManager(x => x.tblInvoices.Where(y => y.fldPayNowToken != null && y.PayNowLink == null &&
                    (y.fldPayNowIsPaid == null || (y.fldPayNowIsPaid.HasValue && y.fldPayNowIsPaid.Value == false))));
                // As with schedules, the PayNow job exists only if such invoices are present when
                // StartAllJobs runs.
                if (paynows.Any())
                {
                    // old payNow download job
                    _logger.Trace("[Job Scheduler] Creating APX 1.0 PayNow download job.");
                    _oldPayNowDownloadJob = new OldPayNowDownloadJob(_loggerFactory, _jobFactory, _invoiceRepositoryFactory, 
                        _paymentInvoiceRepository, _transportListener);
                    _oldPayNowDownloadJob.Start();
                }
            }

            _logger.Trace("[Job Scheduler] Finished creating portal 2 and APX payment download jobs.");
        }

        /// <summary>
        /// All three Run methods follow one pattern: they trigger the job immediately only if it
        /// exists and is idle. The else branch covers both a job that was never created (feature
        /// off, no matching data, or jobs stopped) and one that is running, and logs the same
        /// message for both.
        /// </summary>
        public void RunUnsyncedPaymentDownloadJob()
        {
            if (_unsyncedPaymentDownload != null && !_unsyncedPaymentDownload.IsJobCurrentlyRunning)
            {
                _logger.Trace("[Portal 2] [Job Scheduler] Running unsynced payment download Job now.");
                _unsyncedPaymentDownload.StartNow();
            }
            else
                _logger.Trace("[Portal 2] [Job Scheduler] Unysnced payment download Job is already running.");
        }

        /// <summary>
        /// This job is null whenever no matching legacy schedules were found at start.
        /// </summary>
        public void RunOldRecurringPaymentDownloadJob()
        {
            if (_oldRecurringPaymentDownloadJob != null && !_oldRecurringPaymentDownloadJob.IsJobCurrentlyRunning)
            {
                _logger.Trace("[Portal 2] [Job Scheduler] Running APX 1.0 recurring payment download Job now.");
                _oldRecurringPaymentDownloadJob.StartNow();
            }
            else
                _logger.Trace("[Portal 2] [Job Scheduler] APX 1.0 Recurring payment download Job is already running.");
        }

        /// <summary>
        /// This job is null whenever no matching PayNow invoices were found at start.
        /// </summary>
        public void RunOldPayNowDownloadJob()
        {
            if (_oldPayNowDownloadJob != null && !_oldPayNowDownloadJob.IsJobCurrentlyRunning)
            {
                _logger.Trace("[Portal 2] [Job Scheduler] Running APX 1.0 PayNow download Job now.");
                _oldPayNowDownloadJob.StartNow();
            }
            else
                _logger.Trace("[Portal 2] [Job Scheduler] APX 1.0 PayNow download Job is already running.");
        }

        /// <summary>
        /// The null checks let this run before StartAllJobs, or twice in a row, without error.
        /// Clearing each field makes later Run calls log and do nothing until StartAllJobs runs
        /// again.
        /// </summary>
        public void StopAllJobs()
        {
            _logger.Trace("[Job Scheduler] Canceling all portal 2 and APX payment download jobs.");
            // The portal jobs and the payment method sync job are stopped whatever the portal
            // setting, and their references are cleared.
            if (_documentDownloadJob != null)
            {
                _documentDownloadJob.Stop();
                _documentDownloadJob = null;
            }

            if (_paymentDownloadJob != null)
            {
                _paymentDownloadJob.Stop();
                _paymentDownloadJob = null;
            }

            if (_paymentMethodDownloadJob != null)
            {
                _paymentMethodDownloadJob.Stop();
                _paymentMethodDownloadJob = null;
            }

            if (_apxPaymentMethodSyncJob != null)
            {
                _apxPaymentMethodSyncJob.Stop();
                _apxPaymentMethodSyncJob = null;
            }
            // This job only exists if APX was enabled at start.
            if(_unsyncedPaymentDownload != null)
            {
                _unsyncedPaymentDownload.Stop();
                _unsyncedPaymentDownload = null;
            }

            // Each legacy job also depended on data found at start, so it may legitimately be null
            // here.
            if (_oldRecurringPaymentDownloadJob != null)
            {
                _oldRecurringPaymentDownloadJob.Stop();
                _oldRecurringPaymentDownloadJob = null;
            }

            if (_oldPayNowDownloadJob != null)
            {
                _oldPayNowDownloadJob.Stop();
                _oldPayNowDownloadJob = null;
            }
        }
    }
}
