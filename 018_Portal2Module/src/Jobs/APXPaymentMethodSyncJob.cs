/*
 * Keeps the local table of APX payment methods in step with the APX service, repeating every ten
 * minutes through a job object built from the injected factory. Start attaches a time-gated
 * condition, the JobTask work and the result callbacks to that job and enqueues it. The condition
 * compares the clock with _nextJobRunTime, which StartNow pulls into the past and OnAnyResult
 * pushes ten minutes ahead before re-enqueueing. JobTask loads every contact with an APX payer ID
 * and every stored payment method. For each contact it then deletes local rows the service reports
 * as deleted and saves service methods not yet stored. JobTask also sets the shared ProcessorBase
 * pause, and OnAnyResult releases it.
 */
using Common.Logging;
using AlneBex;
using AlneBex.Client.Transport;
using AlneBex.DAL;
using AlneBex.Jobs;
using AlneBex.DAL.Repositories;
using System;
using System.Diagnostics;
using System.Linq;
using System.Collections.Generic;
using AlneBex.DAL.Optimizations;
using LinqLayer;

namespace Portal2.Module.Jobs
{
    internal class APXPaymentMethodSyncJob
    {
        #region Properties 

        /// <summary>
        /// Set true by JobTask while it works and false at its end. OnAnyResult also clears it, so
        /// a run that throws midway still resets it.
        /// </summary>
        public bool IsJobCurrentlyRunning { get; set; }

        /// <summary>
        /// True from the end of Start until the OnAnyResult of a canceled run clears it. Stop alone
        /// does not reset it.
        /// </summary>
        public bool HasJobStarted { get; set; }

        #endregion Properties 

        #region Fields 

        private readonly ILog _logger = null;
        /// <summary>
        /// Called once per Start, so each Start builds a new job object.
        /// </summary>
        private readonly Func<IJob> _jobFactory = null;
        /// <summary>
        /// Each Get helper creates and disposes its own repository from this factory.
        /// </summary>
        private readonly Func<IContactRepository> _contactFactory = null;
        private readonly Func<IAPXPaymentMethodRepository> _apxPaymentMethodFactory = null;
        private readonly ITransportListener _transportListener = null;

        private readonly Stopwatch _runtimeTimer;
        /// <summary>
        /// Null before Start and again after a canceled run finishes. Stop dereferences it, so Stop
        /// needs a prior Start.
        /// </summary>
        private IJob _paymentMethodSyncJob = null;
        private string _syncJobName = string.Empty;

        /// <summary>
        /// Read by the job condition on each check. It is advanced ten minutes after each
        /// non-canceled run and moved into the past by StartNow.
        /// </summary>
        private DateTime _nextJobRunTime;
        /// <summary>
        /// Records that this instance set the shared pause in JobTask, so OnAnyResult clears only a
        /// pause this job took.
        /// </summary>
        private bool _holdsPause;

        #endregion Fields 

        #region Constructors 

        public APXPaymentMethodSyncJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, Func<IContactRepository> contactRepositoryFactory, 
                 Func<IAPXPaymentMethodRepository> apxPaymentMethodRepository, ITransportListener transportListener)
        {
            _logger = loggerFactory.GetLogger(this.GetType());
            _jobFactory = jobFactory;
            _contactFactory = contactRepositoryFactory;
            _apxPaymentMethodFactory = apxPaymentMethodRepository;
            _transportListener = transportListener;

            _runtimeTimer = new Stopwatch();
            _nextJobRunTime = Portal2Utility.nullDate;

            IsJobCurrentlyRunning = false;
            HasJobStarted = false;

            _syncJobName = "APXPaymentMethodSyncJob";
        }

        #endregion Constructors 

        #region Methods 

        // Public Methods 

        /// <summary>
        /// Start the job
        /// </summary>
        public void Start()
        {
            _logger.Trace(m => m("[{0}] Creating APX Payment Method sync job.", _syncJobName));

            // Each Start replaces the field with a fresh job from the factory.
            _paymentMethodSyncJob = _jobFactory();

            _paymentMethodSyncJob.SetName(_syncJobName)
                                 .ExecuteOnCondition(() =>
                                 {
                                     // Compares local times. For example, with the gate set to
                                     // 14:10, checks at 14:05 return false and checks from 14:10
                                     // on return true.
                                     bool result = DateTime.Now >= _nextJobRunTime;

                                     if (result)
                                     {
                                         _logger.Trace(m => m("[{0}] Condition for APX Payment Method sync job is true. Job will start to run.", _syncJobName));
                                     }

                                     return result;
                                 })
                                 .SetWork(() => JobTask())
                                 .OnFaulted(task => 
                                 {
                                     _logger.Debug(m => m("[{0}] APX Payment Method sync job faulted unexpectedly.", _syncJobName), task.Exception);
                                 })
                                 .OnAnyResult(task =>
                                 {
                                     // Runs after fault, completion or cancel alike, so the
                                     // running flag and the shared pause are released even when
                                     // JobTask threw.
                                     IsJobCurrentlyRunning = false;
                                     if (_holdsPause)
                                     {
                                         _holdsPause = false;
                                         ProcessorBase.SetPauseStatus(false);
                                     }

                                     // A canceled job drops its reference and is not re-queued.
                                     // This is the only branch that ends the ten-minute cycle.
                                     if (_paymentMethodSyncJob.Canceled)
                                     {
                                         _logger.Trace(m => m("[{0}] Canceling APX Payment Method sync job.", _syncJobName));
                                         HasJobStarted = false;
                                         _paymentMethodSyncJob = null;
                                     }
                                     else
                                     {
                                         // Counts from the end of the run, not its start. A run
                                         // finishing at 9:07 next passes the condition at 9:17.
                                         _nextJobRunTime = DateTime.Now.AddMinutes(10);

                                         _logger.Trace(m => m("[{0}] Next job run time is at {1} local time.", _syncJobName, _nextJobRunTime.ToString()));
                                         _logger.Trace(m => m("[{0}] Enqueuing APX Payment Method sync job.", _syncJobName));
                                         // Re-enqueues the same job object, so the condition, work
                                         // and callbacks set in Start stay attached.
                                         _paymentMethodSyncJob.Enqueue();
                                     }
                                 })
                                 .OnCompleted(task =>
                                 {
                                     _logger.Trace(m => m("[{0}] APX Payment Method sync job completed.", _syncJobName));
                                 })
                                 .OnCanceled(task =>
                                 {
                                     _logger.Trace(m => m("[{0}] Canceling APX Payment Method sync job.", _syncJobName));
                                 })
                                 .Enqueue();

            HasJobStarted = true;
        }

        /// <summary>
        /// Stop the job
        /// </summary>
        public void Stop()
        {
            _logger.Trace(m => m("[{0}] Cancel APX Payment Method sync job Requested.", _syncJobName));
            // Only requests cancellation. The reference is cleared later, in OnAnyResult, when the
            // job reports Canceled.
            _paymentMethodSyncJob.Cancel();
        }

        public void StartNow()
        {
            // Takes effect on the condition's next check while the job is enqueued. It changes
            // nothing about a run already in progress.
            _nextJobRunTime = DateTime.Now.AddSeconds(-30);         // Forces job to start immediately. Fire set amount of seconds before DateTime.Now.
        }

        public void JobTask()
        {
            // If processing is already paused, PauseProcessingWhereRequired is called before this
            // run sets the pause itself.
            if (ProcessorBase.IsProcessingPaused)
            {
                ProcessorBase.PauseProcessingWhereRequired();
            }

            // The pause is set and its ownership recorded before any work, so OnAnyResult can
            // release it even if a load below throws.
            ProcessorBase.SetPauseStatus(true);
            _holdsPause = true;

            _logger.Trace(m => m("[{0}] Starting APX Payment Method sync job.", _syncJobName));

            IsJobCurrentlyRunning = true;
            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            // Both loads rethrow on failure, so the run faults before any contact is touched.
            List<Contact> contacts = GetContactsWithAPX();
            List<APXPaymentInfo> otPaymentMethods = GetOTPaymentMethods();
            string merchantID = MyCompany.get_Cache(-1).MyCompany2.APXMerchantID;

            using (APXProPay apxEntrypoint = new APXProPay())
            {
                foreach (Contact contact in contacts)
                {
                    // Lists the payment method IDs already stored for this contact. Stored rows
                    // for payer P with IDs A, A and B give [A, B]. The delete step removes IDs
                    // found in this list, and the create step adds IDs missing from it.
                    List<string> contactSpecificMethodsIDs = otPaymentMethods.Where(x => x.PayerID == contact.APXPayerID).Select(x => x.PaymentMethodID).Distinct().ToList();

                    // The delete and create steps each have their own try, so a failure is logged
                    // and the loop moves on to the next step or contact.
                    try
                    {
                        APXPaymentMethodsResponse deletedApxPaymentMethodsResponse = (APXPaymentMethodsResponse)apxEntrypoint.GetDeletedAPXPaymentMethods(contact.APXPayerID, merchantID);

                        if (deletedApxPaymentMethodsResponse.paymentMethods.Any())
                        {
                            // Only deleted tokens that also exist locally are removed. Remote
                            // deletions never stored here are ignored.
                            List<APXPaymentMethods> localApxMethodResults = deletedApxPaymentMethodsResponse.paymentMethods.Where(x => contactSpecificMethodsIDs.Contains(x.tokenId)).ToList().Distinct().ToList();

                            foreach (APXPaymentMethods localApxMethod in localApxMethodResults)
                            {
                                var apxMethodManager = new APXPaymentInfoManager(contact.APXPayerID, localApxMethod.tokenId);
                                // Looks up the stored row by payer ID and token before deleting
                                // it.
                                var apxToBeDeleted = apxMethodManager.FirstOrDefault();
                                apxMethodManager.Delete(apxToBeDeleted);
                                _logger.Trace(m => m("[{0}] Deleted payment method application with ID = {1}.", _syncJobName, localApxMethod));
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        _logger.Trace("[" + _syncJobName + "] Failed to delete payment method application for contact " + contact.CompanyName + ".", e);
                    }

                    try
                    {
                        APXPaymentMethodsResponse existingApxPaymentMethodsResponse = (APXPaymentMethodsResponse)apxEntrypoint.GetExistingAPXPaymentMethods(contact.APXPayerID, merchantID);

                        // Contacts whose payer ID is "abacus" get no new rows, although their
                        // deletions above still run.
                        if (existingApxPaymentMethodsResponse.paymentMethods.Any() && contact.APXPayerID != "abacus")
                        {
                            // Keeps remote methods whose token is not stored locally. With remote
                            // tokens A and C and a local list of [A, B], only C is saved.
                            List<APXPaymentMethods> apxMethodResults = existingApxPaymentMethodsResponse.paymentMethods.Where(x => !contactSpecificMethodsIDs.Contains(x.tokenId)).ToList();

                            foreach (APXPaymentMethods apxMethod in apxMethodResults)
                            {
                                // AccountName joins the remote first and last names with one
                                // space, so "Ann" and "Lee" become "Ann Lee".
                                APXPaymentInfo paymentInfo = new APXPaymentInfo
                                {
                                    AccountName = apxMethod.first + " " + apxMethod.last,
                                    ExpirationDate = apxMethod.expiration,
                                    FourDigitNum = apxMethod.accountNumber,
                                    PayerID = contact.APXPayerID,
                                    PaymentMethodID = apxMethod.tokenId,
                                    PaymentType = apxMethod.creditCardType
                                };

                                // The manager is built with a null method ID because this call
                                // saves a new row rather than loading an existing one.
                                APXPaymentInfoManager apxMethodManager = new APXPaymentInfoManager(contact.APXPayerID, null);
                                apxMethodManager.Save(paymentInfo);

                                _logger.Trace("[" + _syncJobName + "] Created new payment method with ID = " + apxMethod.tokenId + ".");
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        _logger.Trace("[" + _syncJobName + "] Failed to create payment method application contact " + contact.CompanyName + ".", e);
                    }
                }
            }

            // Reached only when both loads succeed, because each per-contact failure is caught
            // above.
            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;
            _logger.Trace(m => m("[{0}] APX payment method sync job finished. Elapsed Runtime [{1}]", _syncJobName, _runtimeTimer.Elapsed));
        }

        /// <summary>
        /// Returns the contacts with a non-empty APX payer ID. A failure is logged at Debug level
        /// and rethrown, which ends JobTask.
        /// </summary>
        private List<Contact> GetContactsWithAPX()
        {
            List<Contact> result = new List<Contact>();

            try
            {
                using (IContactRepository repository = _contactFactory())
                {
                    result = repository.Get(db => db.tblContacts).Where(x => !String.IsNullOrEmpty(x.APXPayerID)).ToList();
                }
            }
            catch (Exception e)
            {
                _logger.Debug(m => m("[" + _syncJobName + "] Failed to get contacts. Logging exception."), e);
                throw e;
            }

            return result;
        }

        /// <summary>
        /// Returns every stored payment row with no filter. Rows are matched to contacts later by
        /// PayerID.
        /// </summary>
        private List<APXPaymentInfo> GetOTPaymentMethods()
        {
            List<APXPaymentInfo> result = new List<APXPaymentInfo>();

            try
            {
                using (IAPXPaymentMethodRepository repository = _apxPaymentMethodFactory())
                {
                    result = repository.Get(db => db.tblAPXPayments).ToList();
                }
            }
            catch (Exception e)
            {
                _logger.Debug(m => m("[" + _syncJobName + "] Failed to get payment methods. Logging exception."), e);
                throw e;
            }

            return result;
        }

        #endregion Methods 
    }
}
