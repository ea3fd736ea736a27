/*
 * Copies APX payment methods held by Portal 2 into the local payment table and removes local rows
 * that the portal no longer lists, on a ten-minute cycle. Start builds a job from the factory. Its
 * condition needs _nextJobRunTime to have passed and Manager.Instance to report Portal 2
 * authentication. OnAnyResult releases the shared pause and re-enqueues the job ten minutes later
 * unless it was canceled. JobTask matches portal method IDs against the Portal2ID column of local
 * rows. Portal IDs not yet stored are created and tied to the contact with the matching
 * TaxEntityID, and stored IDs missing from the portal are deleted. When the portal returns null or
 * an empty list, nothing is changed.
 */
using Common.Logging;
using LinqLayer;
using AlneBex;
using AlneBex.Client.Transport;
using AlneBex.DAL;
using AlneBex.DAL.Repositories;
using AlneBex.Jobs;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;

namespace Portal2.Module.Jobs
{
    public class PaymentMethodDownloadJob
    {
        #region Properties 

        /// <summary>
        /// Set by JobTask while it works and cleared at its end and in OnAnyResult, so a faulted
        /// run still resets it.
        /// </summary>
        public bool IsJobCurrentlyRunning { get; set; }

        /// <summary>
        /// Becomes true after Start enqueues the job. Only the OnAnyResult of a canceled run sets
        /// it back to false.
        /// </summary>
        public bool HasJobStarted { get; set; }

        #endregion Properties 

        #region Fields 

        private readonly ILog _logger = null;
        private readonly Func<IJob> _jobFactory = null;
        private readonly ITransportListener _transportListener = null;
        private readonly Func<IContactRepository> _contactFactory = null;
        /// <summary>
        /// A repository is created and disposed for each load in GetOTPaymentMethods.
        /// </summary>
        private readonly Func<IAPXPaymentMethodRepository> _apxPaymentMethodFactory = null;

        private readonly Stopwatch _runtimeTimer;
        /// <summary>
        /// Null until Start runs and again after a canceled run completes. Stop calls Cancel on it
        /// without a null check.
        /// </summary>
        private IJob _paymentMethodDownloadJob = null;
        private string _syncJobName = string.Empty;

        /// <summary>
        /// Gate read by the job condition. It is set ten minutes past the end of each non-canceled
        /// run.
        /// </summary>
        private DateTime _nextJobRunTime;
        /// <summary>
        /// True only between JobTask taking the shared pause and OnAnyResult releasing it.
        /// </summary>
        private bool _holdsPause;

        #endregion Fields 

        #region Constructors 

        public PaymentMethodDownloadJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, ITransportListener transportListener, Func<IContactRepository> contactFactory, Func<IAPXPaymentMethodRepository> apxPaymentMethodFactory)
        {
            _logger = loggerFactory.GetLogger(this.GetType());
            _jobFactory = jobFactory;
            _transportListener = transportListener;

            _runtimeTimer = new Stopwatch();
            _nextJobRunTime = Portal2Utility.nullDate;

            _contactFactory = contactFactory;
            _apxPaymentMethodFactory = apxPaymentMethodFactory;

            IsJobCurrentlyRunning = false;
            HasJobStarted = false;

            _syncJobName = "PaymentMethodDownloadJob";
        }

        #endregion Constructors 

        #region Methods 

        // Public Methods 

        /// <summary>
        /// Start the job
        /// </summary>
        public void Start()
        {
            _logger.Trace(m => m("[Portal 2] [{0}] Creating portal 2 payment method download job.", _syncJobName));

            _paymentMethodDownloadJob = _jobFactory();

            _paymentMethodDownloadJob.SetName(_syncJobName)
                                 .ExecuteOnCondition(() =>
                                 {
                                     // The authentication check blocks synchronously on its task.
                                     // Because of the short-circuit &&, it runs only once the
                                     // scheduled time has passed.
                                     bool result = DateTime.Now >= _nextJobRunTime && Manager.Instance.IsPortal2Authenticated().GetAwaiter().GetResult(); 

                                     if (result)
                                     {
                                         _logger.Trace(m => m("[Portal 2] [{0}] Condition for portal 2 payment method download job is true. Job will start to run.", _syncJobName));
                                     }

                                     return result;
                                 })
                                 .SetWork(() => JobTask())
                                 .OnFaulted(task =>
                                 {
                                     _logger.Debug(m => m("[Portal 2] [{0}] Portal 2 payment method download job faulted unexpectedly.", _syncJobName), task.Exception);
                                 })
                                 .OnAnyResult(task =>
                                 {
                                     // Runs for every outcome, so the running flag and any pause
                                     // this job holds are released even after a fault.
                                     IsJobCurrentlyRunning = false;
                                     if (_holdsPause)
                                     {
                                         _holdsPause = false;
                                         ProcessorBase.SetPauseStatus(false);
                                     }

                                     // A canceled job is dropped and not re-queued. Every other
                                     // outcome, including a fault, schedules the next run.
                                     if (_paymentMethodDownloadJob.Canceled)
                                     {
                                         _logger.Trace(m => m("[Portal 2] [{0}] Canceling portal 2 payment method download job.", _syncJobName));
                                         HasJobStarted = false;
                                         _paymentMethodDownloadJob = null;
                                     }
                                     else
                                     {
                                         // The next run is ten minutes after this one ended. For
                                         // example, a run ending at 16:42 is next allowed at
                                         // 16:52.
                                         _nextJobRunTime = DateTime.Now.AddMinutes(10);

                                         _logger.Trace(m => m("[Portal 2] [{0}] Next job run time is at {1} local time.", _syncJobName, _nextJobRunTime.ToString()));
                                         _logger.Trace(m => m("[Portal 2] [{0}] Enqueuing portal 2 payment method download job.", _syncJobName));
                                         // Re-enqueues the same configured job, so its condition
                                         // and callbacks carry over to the next cycle.
                                         _paymentMethodDownloadJob.Enqueue();
                                     }
                                 })
                                 .OnCompleted(task =>
                                 {
                                     _logger.Trace(m => m("[Portal 2] [{0}] Portal 2 payment method download job completed.", _syncJobName));
                                 })
                                 .OnCanceled(task =>
                                 {
                                     _logger.Trace(m => m("[Portal 2] [{0}] Canceling Portal 2 payment method download job.", _syncJobName));
                                 })
                                 .Enqueue();

            HasJobStarted = true;
        }

        /// <summary>
        /// Stop the job
        /// </summary>
        public void Stop()
        {
            _logger.Trace(m => m("[Portal 2] [{0}] Cancel Requested.", _syncJobName));
            // Cancellation is only requested here. The reference and HasJobStarted are cleared in
            // OnAnyResult.
            _paymentMethodDownloadJob.Cancel();
        }

        public void JobTask()
        {
            // Runs PauseProcessingWhereRequired first when processing is already paused, then
            // takes the pause for this job.
            if (ProcessorBase.IsProcessingPaused)
            {
                ProcessorBase.PauseProcessingWhereRequired();
            }

            // Ownership is recorded right after setting the pause, so OnAnyResult releases it even
            // if a portal or database call below throws.
            ProcessorBase.SetPauseStatus(true);
            _holdsPause = true;

            _logger.Trace(m => m("[Portal 2] [{0}] Starting portal 2 payment method download job.", _syncJobName));

            IsJobCurrentlyRunning = true;
            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            // Fetched before the local rows. Only a null or empty result skips the sync, and a
            // thrown exception faults the run.
            List<PortalServiceModel.ViewModels.APXPaymentMethodDTO> portal2PaymentMethods = Manager.Instance.GetAllAPXPaymentMethods();
            List<APXPaymentInfo> otPaymentMethods = GetOTPaymentMethods();

            // With an empty portal list the delete step is skipped as well, so local rows are kept
            // rather than all removed.
            if (portal2PaymentMethods != null && portal2PaymentMethods.Any())
            {
                // Set of IDs the portal currently has. Portal IDs 5, 5 and 9 give [5, 9].
                List<int> availablePortal2PaymentMethodIDs = portal2PaymentMethods.Select(x => x.ID).Distinct().ToList();
                // otPaymentMethods holds only rows with a non-zero portal ID, and -1 is excluded here, so
                // only rows with a positive or other non-sentinel portal ID that the portal
                // dropped are deleted.
                List<APXPaymentInfo> paymentInfoThatShouldBeDeleted = otPaymentMethods.Where(x => !availablePortal2PaymentMethodIDs.Contains(x.Portal2ID) && x.Portal2ID != -1).ToList();

                // IDs treated as already synced, meaning stored rows whose Portal2ID is neither 0
                // nor -1. Local IDs 5, 7 and -1 give [5, 7].
                List<int> syncedPortal2IDs = otPaymentMethods.Where(x => x.Portal2ID != 0 && x.Portal2ID != -1).Select(x => x.Portal2ID).Distinct().ToList();
                // Loaded only when the portal returned data. A failure here is rethrown and faults
                // the run before anything is created.
                List<Contact> Portal2Contacts = GetPortal2Contacts();

                // Portal methods with no synced local row. With portal IDs [5, 9] and synced IDs
                // [5, 7], only 9 is created, while 7 falls into the delete list.
                List<PortalServiceModel.ViewModels.APXPaymentMethodDTO> portal2MethodsThatShouldBeCreated = portal2PaymentMethods.Where(x => !syncedPortal2IDs.Contains(x.ID)).ToList();

                foreach (PortalServiceModel.ViewModels.APXPaymentMethodDTO paymentMethod in portal2MethodsThatShouldBeCreated)
                {
                    // Each creation has its own try, so one failed method is logged at Debug level
                    // and the rest still proceed.
                    try
                    {
                        // Takes the first contact whose TaxEntityID matches the portal method's
                        // tax entity.
                        Contact contact = Portal2Contacts.Where(x => x.TaxEntityID == paymentMethod.TaxEntityID).FirstOrDefault();

                        // A contact with no APX payer ID first gets the portal's payer ID, saved
                        // through ContactManager before the payment row is written.
                        if (String.IsNullOrEmpty(contact.APXPayerID))
                        {
                            // Reloads the contact through ContactManager by its ContactID and
                            // saves that copy, not the instance from the repository list.
                            ContactManager cMgr = new ContactManager(contact.ContactID, ContactManager.ID_Type.ContactID, -1);
                            Contact src = cMgr.FirstOrDefault();
                            src.APXPayerID = paymentMethod.PayerID;
                            cMgr.Save(src);
                        }

                        // Portal2ID holds the portal's ID, so later runs count this row as synced
                        // and do not create it again. A null IsCreditCard is stored as false.
                        APXPaymentInfo paymentInfo = new APXPaymentInfo
                        {
                            AccountName = paymentMethod.AccountName,
                            ExpirationDate = paymentMethod.ExpirationDate,
                            FourDigitNum = paymentMethod.FourDigitNum,
                            PayerID = paymentMethod.PayerID,
                            PaymentMethodID = paymentMethod.PaymentMethodID,
                            PaymentType = paymentMethod.PaymentType,
                            Portal2ID = paymentMethod.ID,
                            IsCreditCard = paymentMethod.IsCreditCard.GetValueOrDefault()
                        };

                        // The manager is built with a null method ID because it is used here only
                        // to save a new row.
                        APXPaymentInfoManager apxMethodManager = new APXPaymentInfoManager(paymentMethod.PayerID, null);
                        apxMethodManager.Save(paymentInfo);

                        _logger.Trace(m => m("[Portal 2] [{0}] Created new payment method application with portal 2 ID = {1}", _syncJobName, paymentMethod.ID));
                    }
                    catch (Exception e)
                    {
                        _logger.Debug(m => m("[Portal 2] [{0}] Failed to create a new OT payment method portal 2 ID = {1}", _syncJobName, paymentMethod.ID), e);
                    }
                }

                // Deletions run after all creations. Each one has its own try, so a failure is
                // logged and the loop continues.
                foreach (APXPaymentInfo paymentMethod in paymentInfoThatShouldBeDeleted)
                {
                    try
                    {
                        // Finds the stored row by payer ID and payment method ID, then deletes the
                        // first match.
                        var apxMethodManager = new APXPaymentInfoManager(paymentMethod.PayerID, paymentMethod.PaymentMethodID);
                        var apxToBeDeleted = apxMethodManager.FirstOrDefault();
                        apxMethodManager.Delete(apxToBeDeleted);
                        _logger.Trace(m => m("[Portal 2] [{0}] Deleted payment method application with portal 2 ID = {1}", _syncJobName, paymentMethod.ID));
                    }
                    catch (Exception e)
                    {
                        _logger.Debug(m => m("[Portal 2] [{0}] Failed to create a new OT payment method portal 2 ID = {1}", _syncJobName, paymentMethod.ID), e);
                    }
                }
            }

            // Also reached when the portal returned no data, so every run logs its elapsed time.
            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;
            _logger.Trace(m => m("[Portal 2] [{0}] Portal 2 payment method download job finished. Elapsed Runtime [{1}]", _syncJobName, _runtimeTimer.Elapsed));
        }

        /// <summary>
        /// Returns contacts with a non-zero TaxEntityID, which are the only ones JobTask can match
        /// to portal methods. A failure is logged and rethrown.
        /// </summary>
        private List<Contact> GetPortal2Contacts()
        {
            List<Contact> result = new List<Contact>();

            try
            {
                using (IContactRepository repository = _contactFactory())
                {
                    result = repository.Get(db => db.tblContacts).Where(x => x.TaxEntityID != 0).ToList();
                }
            }
            catch (Exception e)
            {
                _logger.Debug(m => m("[Portal 2] [" + _syncJobName + "] Failed to get contacts. Logging exception."), e);
                throw e;
            }

            return result;
        }

        /// <summary>
        /// Loads local payment rows that carry a portal ID. Rows with Portal2ID 0 are never deleted
        /// or counted as synced by JobTask.
        /// </summary>
        private List<APXPaymentInfo> GetOTPaymentMethods()
        {
            List<APXPaymentInfo> result = new List<APXPaymentInfo>();

            try
            {
                using (IAPXPaymentMethodRepository repository = _apxPaymentMethodFactory())
                {
                    // The Portal2ID filter is applied after the repository returns the table
                    // query. The repository is disposed once ToList has run.
                    result = repository.Get(db => db.tblAPXPayments).Where(x => x.Portal2ID != 0).ToList();
                }
            }
            catch (Exception e)
            {
                _logger.Debug(m => m("[Portal 2] [" + _syncJobName + "] Failed to get payment methods. Logging exception."), e);
                throw e;
            }

            return result;
        }

        #endregion Methods 
    }
}
