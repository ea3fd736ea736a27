/*
 * Keeps old-style recurring payment schedules in the database in step with the remote recurring
 * payment service. For each selected schedule it creates local payment records for successful
 * remote payments that have none, and refreshes the schedule's totals, dates and status flags.
 * Start builds a job whose condition gates each run on _nextJobRunTime and whose work is JobTask.
 * After any run that was not canceled, the result handler pushes the gate 10 minutes out and
 * re-enqueues the same job, so it repeats until Stop cancels it. JobTask turns the shared
 * ProcessorBase pause on and records that in _holdsPause, and the result handler turns it off. IDs
 * of newly created payments are sent to the CorpApp client in one transport message after all
 * schedules are processed.
 */
using LinqLayer;
using ServiceRegistryHelper;
using AlneBex.DAL.Repositories;
using AlneBex.DAL.Optimizations;
using AlneBex.Jobs;
using AlneBex.Client.Transport;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Portal2Transport.ToClient;
using Common.Logging;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;

namespace Portal2.Module.Jobs
{
    /// <summary>
    /// Holds job state between runs; the public flags let callers see whether the job is enqueued
    /// and whether a run is in progress.
    /// </summary>
    public class OldRecurringPaymentDownloadJob
    {
        /// <summary>
        /// Set true inside JobTask and cleared both at the end of JobTask and in the OnAnyResult
        /// handler, so it also clears when JobTask throws before reaching its end.
        /// </summary>
        public bool IsJobCurrentlyRunning { get; set; }
        /// <summary>
        /// True once Start has enqueued the job; reset to false only when a run ends with the job
        /// canceled.
        /// </summary>
        public bool HasJobStarted { get; set; }

        readonly ILog _logger = null;
        readonly Func<IJob> _jobFactory = null;
        /// <summary>
        /// Called once per JobTask run; the repository is disposed when the run's using block ends.
        /// </summary>
        readonly Func<IAPXRecurringPaymentScheduleRepository> _apxRecurringPaymentScheduleRepositoryFactory = null;
        /// <summary>
        /// Called once per schedule, so every schedule is read and saved through its own repository
        /// instance.
        /// </summary>
        readonly Func<IPaymentRepository> _paymentRepositoryFactory = null;
        /// <summary>
        /// Used only to send the refresh message for newly created payments.
        /// </summary>
        readonly ITransportListener _transportListener = null;

        /// <summary>
        /// Built by Start and set to null when a run ends canceled, after which Start must be
        /// called again for any further runs.
        /// </summary>
        IJob _recurringPaymentDownloadJob = null;
        /// <summary>
        /// Reset and restarted at the start of every run, so the logged elapsed time covers only
        /// the latest run.
        /// </summary>
        readonly Stopwatch _runtimeTimer = null;
        /// <summary>
        /// Gate read by the job condition; moved by the result handler after each non-canceled run
        /// and by StartNow.
        /// </summary>
        DateTime _nextJobRunTime;
        /// <summary>
        /// True from the moment JobTask sets the pause until the result handler releases it, so the
        /// handler releases only a pause this job set.
        /// </summary>
        bool _holdsPause;
        string _syncJobName = string.Empty;

        /// <summary>
        /// Exact text compared with the next scheduled payment date from the status response; a
        /// match is stored as Utility.NullDate instead of being converted.
        /// </summary>
        const string APXRecurringNullDate = "1900-01-01";

        /// <summary>
        /// Only stores dependencies and sets initial state; no job exists until Start is called.
        /// </summary>
        public OldRecurringPaymentDownloadJob
        (
            ILoggerFactoryAdapter loggerFactory,
            Func<IJob> jobFactory,
            Func<IAPXRecurringPaymentScheduleRepository> apxRecurringPaymentScheduleRepositoryFactory,
            Func<IPaymentRepository> paymentRepositoryFactory,
            ITransportListener transportListener
        )
        {
            _logger = loggerFactory.GetLogger(GetType());

            _jobFactory = jobFactory;
            _apxRecurringPaymentScheduleRepositoryFactory = apxRecurringPaymentScheduleRepositoryFactory;
            _paymentRepositoryFactory = paymentRepositoryFactory;
            _transportListener = transportListener;

            _runtimeTimer = new Stopwatch();
            _nextJobRunTime = Portal2Utility.nullDate;
            IsJobCurrentlyRunning = false;
            HasJobStarted = false;

            _syncJobName = "OldRecurringPaymentDownloadJob";
        }

        /// <summary>
        /// Builds the job pipeline and enqueues it once; later runs are re-enqueued by the
        /// OnAnyResult handler, so Start is only needed again after a cancellation has cleared the
        /// job.
        /// </summary>
        public void Start()
        {
            _logger.Trace(string.Format("[{0}] Creating APX 1.0 recurring payment download job.", _syncJobName));
            _recurringPaymentDownloadJob = _jobFactory();
            _recurringPaymentDownloadJob
                .SetName(_syncJobName)
                .ExecuteOnCondition(() =>
                {
                    // Compares the local clock with the gate; a run that finishes at time T sets
                    // the gate to T plus 10 minutes, so checks before then return false and the
                    // job waits.
                    bool conditionMet = DateTime.Now >= _nextJobRunTime;

                    if (conditionMet)
                    {
                        _logger.Trace(string.Format(
                            "[{0}] Condition for APX 1.0 recurring payment download job is true. Job will start to run.",
                            _syncJobName));
                    }

                    return conditionMet;
                })
                .SetWork(() => JobTask())
                .OnFaulted(task =>
                {
                    // Only logs the exception; the next run is scheduled by the OnAnyResult
                    // handler, not here.
                    _logger.Debug(
                        string.Format("[{0}] APX 1.0 recurring payment download job faulted unexpectedly.", _syncJobName),
                        task.Exception);
                })
                .OnAnyResult(task =>
                {
                    // Cleared here as well because an exception escaping JobTask skips its own
                    // reset at the end.
                    IsJobCurrentlyRunning = false;
                    // The pause is released only when this job took it, so a pause set elsewhere
                    // is left alone.
                    if (_holdsPause)
                    {
                        _holdsPause = false;
                        ProcessorBase.SetPauseStatus(false);
                    }

                    // A canceled job is dropped and marked not started, and it is not enqueued
                    // again.
                    if (_recurringPaymentDownloadJob.Canceled)
                    {
                        _logger.Trace(
                            string.Format("[{0}] Canceling APX 1.0 recurring payment download job.", _syncJobName));
                        HasJobStarted = false;
                        _recurringPaymentDownloadJob = null;
                    }
                    else
                    {
                        // Counted from the end of the run: a run starting at T and lasting 3
                        // minutes next becomes eligible at T plus 13 minutes.
                        _nextJobRunTime = DateTime.Now.AddMinutes(10);
                        _logger.Trace(
                            string.Format(
                                "[{0}] Next job run time is at {1} local time.", _syncJobName,
                                _nextJobRunTime.ToString()));
                        _logger.Trace(
                            string.Format("[{0}] Enqueuing APX 1.0 recurring payment download job.", _syncJobName));
                        // The same job instance is re-enqueued; its condition holds it back until
                        // the new gate is reached.
                        _recurringPaymentDownloadJob.Enqueue();
                    }
                })
                .OnCompleted(task =>
                {
                    _logger.Trace(string.Format("[{0}] APX 1.0 Recurring payment download job completed.", _syncJobName));
                })
                .OnCanceled(task =>
                {
                    _logger.Trace(string.Format("[{0}] Canceling APX 1.0 recurring payment download job.", _syncJobName));
                })
                .Enqueue();

            HasJobStarted = true;
        }

        /// <summary>
        /// Only requests cancellation; the job reference is cleared later by the OnAnyResult
        /// handler when the run reports canceled. It needs a job built by Start that has not yet
        /// been cleared.
        /// </summary>
        public void Stop()
        {
            _logger.Trace(string.Format("[APX 1.0 Recurring Payments] [{0}] Cancel Requested.", _syncJobName));
            _recurringPaymentDownloadJob.Cancel();
        }

        /// <summary>
        /// Moves the gate 30 seconds into the past so the next condition check passes; it neither
        /// enqueues nor runs the job itself, so it only takes effect while the job is queued.
        /// </summary>
        public void StartNow()
        {
            _nextJobRunTime = DateTime.Now.AddSeconds(-30);
        }

        /// <summary>
        /// Synchronizes every selected schedule with the remote service, creating missing payments
        /// and updating schedule fields, then sends the created payment IDs on for refresh.
        /// Failures inside one schedule are logged and do not stop the others.
        /// </summary>
        public void JobTask()
        {
            // When processing is already paused, ProcessorBase is asked to handle that before this
            // job sets the pause itself.
            if (ProcessorBase.IsProcessingPaused)
            {
                ProcessorBase.PauseProcessingWhereRequired();
            }

            // The pause stays set when this method returns; the OnAnyResult handler releases it
            // after the run.
            ProcessorBase.SetPauseStatus(true);
            _holdsPause = true;

            _logger.Trace(string.Format(
                        "[APX 1.0 Recurring Payments] [{0}] Starting recurring payment download job.", _syncJobName));
            IsJobCurrentlyRunning = true;

            // Reset before Start so time from earlier runs is not added in.
            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            // Collects IDs of payments created for all schedules in this run, so a single refresh
            // message covers them.
            List<int> paymentIDsToRefresh = new List<int>();
            using (var scheduleRepository = _apxRecurringPaymentScheduleRepositoryFactory())
            {
                // One remote client instance serves every schedule in this run and is disposed
                // when the run ends.
                using (var apxSubmit = new APXRecurringPayments())
                {
                    bool getAllSchedules = false;
                    // Declared outside the schedule loop, so once any schedule sets it, it stays
                    // true for the later schedules of the same run.
                    bool migratingFromAPX20 = false;

                    try
                    {
                        // Reads the setting from the first company folder after sorting; any
                        // exception while reading falls back to fetching only upcoming schedules.
                        getAllSchedules = RegistryHelper.GetAllAPXRecurringPaymentSchedules(RegistryHelper.CompanyRegistryFolders().OrderBy(x => x).FirstOrDefault());
                    }
                    catch (Exception)
                    {
                        getAllSchedules = false;
                    }

                    IList<APXRecurringPaymentSchedule> schedules;
                    if (getAllSchedules)
                    {
                        _logger.Trace("[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Getting all old recurring schedules from the DB.");
                        schedules = scheduleRepository.Get(x => x.tblAPXRecurringPaymentSchedules);
                    }
                    else
                    {
                        _logger.Trace("[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Getting upcoming old recurring schedules from the DB.");
                        // Selects schedules with a next payment date whose date part is today or
                        // earlier, and that are neither completed nor expired (null counts as not
                        // set). For example, a schedule due yesterday with Completed null and
                        // Expired false is included, while one due tomorrow is not.
                        schedules = scheduleRepository.Get(
                            x =>
                            x.tblAPXRecurringPaymentSchedules.Where(
                                y =>
                                y.NextPaymentDate.HasValue && y.NextPaymentDate.Value.Date <= DateTime.Now.Date &&
                                ((!y.Completed.HasValue || (y.Completed.HasValue && !y.Completed.Value)) &&
                                (!y.Expired.HasValue || (y.Expired.HasValue && !y.Expired.Value)))));
                    }

                    _logger.Trace(
                        string.Format(
                            "[APX 1.0 Recurring Payments] [{0}] Checking {1} APX 1.0 payment schedule(s).", _syncJobName,
                            schedules.Count()));

                    // Every schedule is handled inside its own try block; an exception logs the
                    // schedule's identifier and moves on. Payments already saved for that schedule
                    // stay saved, while the schedule itself is not saved if the failure comes
                    // before its Save.
                    foreach (APXRecurringPaymentSchedule schedule in schedules)
                    {
                        try
                        {
                            using (var paymentRepository = _paymentRepositoryFactory())
                            {
                                _logger.Trace(
                                    "[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Checking for linked payments for payment schedule with APX ID = " +
                                    schedule.APXScheduleIdentifier);
                                // Local payments carrying the schedule's identifier; this list
                                // gets the newly created payments added to it further down.
                                IList<Payment> linkedPayments =
                                    paymentRepository.Get(
                                        x =>
                                        x.tblPayments.Where(
                                            y => y.APXScheduleIdentifier == schedule.APXScheduleIdentifier));
                                _logger.Trace(
                                    string.Format(
                                        "[APX 1.0 Recurring Payments] [{0}] Found {1} linked payment(s)",
                                        _syncJobName,
                                        linkedPayments.Count()));

                                APXSuccessfulRecurringPaymentResponse successfulPaymentsResponse =
                                    apxSubmit.OldGetSuccessfulPayments(schedule.APXScheduleIdentifier);
                                // A non-zero return code aborts this schedule through the catch
                                // below.
                                if (successfulPaymentsResponse.ReturnCode != 0)
                                    throw new Exception(
                                        "Error getting APX 1.0 successful payments: " +
                                        successfulPaymentsResponse.DisplayMessage);

                                List<SuccessfulPaymentsResponse> successfulScheduledPayments =
                                    successfulPaymentsResponse.Item.ScheduledPaymentList;

                                _logger.Trace(
                                    string.Format(
                                        "[APX 1.0 Recurring Payments] [{0}] Got {1} successful payment(s) from APX 1.0.",
                                        _syncJobName, successfulScheduledPayments.Count()));

                                // Remote amounts are in hundredths, so payments of 1000 and 2550
                                // give a total of 35.5. Every successful remote payment is
                                // counted, whether or not a local payment is linked to it.
                                schedule.TotalCharged =
                                    Convert.ToDouble(successfulScheduledPayments.Sum(x => x.PaymentAmount))/100;
                                _logger.Trace(string.Format("[APX 1.0 Recurring Payments] [{0}] Calculated total charged amount = {1}", _syncJobName, schedule.TotalCharged));

                                // Transaction history IDs already covered locally; any remote
                                // successful payment whose ID is missing from this set gets a
                                // local payment created.
                                List<string> uniquePaymentTransactionHistoryIds =
                                    linkedPayments.Select(x => x.APXTransactionHistoryID).Distinct().ToList();

                                // check if any successful scheduled payments don't exist as a payment
                                if (
                                    successfulScheduledPayments.Any(
                                        x => !uniquePaymentTransactionHistoryIds.Contains(x.TransactionHistoryId)))
                                {
                                    // Set whenever at least one remote successful payment has no
                                    // local counterpart.
                                    migratingFromAPX20 = true;

                                    // download delta between APX2 and linked scheduled payments                                    
                                    List<SuccessfulPaymentsResponse> unlinkedScheduledPayment =
                                        successfulScheduledPayments.Where(
                                            x => !uniquePaymentTransactionHistoryIds.Contains(x.TransactionHistoryId))
                                            .ToList();

                                    _logger.Trace(
                                        string.Format(
                                            "[APX 1.0 Recurring Payments] [{0}] Downloading {1} APX 1.0 payment(s) for this payment schedule.", _syncJobName, unlinkedScheduledPayment.Count()));

                                    // download
                                    foreach (SuccessfulPaymentsResponse unlinkedPayment in unlinkedScheduledPayment)
                                    {
                                        _logger.Trace("[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Starting to create a OTW payment.");
                                        // Each new payment is filled from the schedule and the
                                        // remote entry, then saved on its own.
                                        Payment onTheWebPayment = paymentRepository.Create();

                                        onTheWebPayment.ContactID = schedule.ContactID;
                                        // Hundredths again: a remote amount of 4999 becomes 49.99;
                                        // the payment date keeps only its date part.
                                        onTheWebPayment.Amount = Convert.ToDouble(unlinkedPayment.PaymentAmount)/100;
                                        onTheWebPayment.PaymentDate = Convert.ToDateTime(unlinkedPayment.PaymentDate).Date;
                                        onTheWebPayment.APXTransactionHistoryID = unlinkedPayment.TransactionHistoryId;
                                        onTheWebPayment.APXMerchantProfileID = schedule.SelectedMerchantProfileID;
                                        onTheWebPayment.APXVoidable = true;
                                        onTheWebPayment.APXVoidableLastCheck = DateTime.Now;
                                        onTheWebPayment.APXScheduleIdentifier = schedule.APXScheduleIdentifier;
                                        onTheWebPayment.CheckCreditCardNumber = "APX Recurring Payment";
                                        using (var paymentInfo =
                                            new APXPaymentInfoManager(schedule.SelectedPaymentMethodID, true))
                                        {
                                            // Stays 0 when no payment info is found or when the
                                            // description does not map to exactly one payment
                                            // type.
                                            onTheWebPayment.PaymentTypeID = 0;
                                            if (paymentInfo.Count > 0)
                                            {
                                                string description = paymentInfo.FirstOrDefault().PaymentType;
                                                onTheWebPayment.PaymentTypeID =
                                                    GetPayNowPaymentTypeIDfromDescription(description);
                                            }

                                            paymentRepository.Save(onTheWebPayment);
                                            // Recorded right after Save so the later refresh
                                            // message includes it.
                                            paymentIDsToRefresh.Add(onTheWebPayment.PaymentID);
                                        }
                                        _logger.Trace(string.Format("[APX 1.0 Recurring Payments] [{0}] OTW payment created with ID = {1}", _syncJobName, onTheWebPayment.PaymentID));

                                        // Added so the count taken below includes the payments
                                        // just created.
                                        linkedPayments.Add(onTheWebPayment);
                                    }
                                }

                                // Uses the linked local count, not the remote count: 3 remote
                                // successes with 1 linked payment give 3 after the 2 creations.
                                // This must be set before UpdatePaymentScheduleWithScheduleStatus,
                                // whose Completed branch compares it with NumberOfPayments.
                                schedule.NumberOfSuccessfulPayments = linkedPayments.Count();
                                _logger.Trace(
                                    string.Format(
                                        "[APX 1.0 Recurring Payments] [{0}] Updating APX 1.0 payment schedule's number of successful payments to the linked payment count = {1}.",
                                        _syncJobName, linkedPayments.Count()));

                                APXRecurringPaymentScheduleStatusResponse scheduleStatusResponse =
                                    apxSubmit.OldRequestScheduleStatus(schedule.APXScheduleIdentifier);
                                // As above, a non-zero code ends this schedule's processing before
                                // anything on the schedule is saved.
                                if (scheduleStatusResponse.ReturnCode != 0)
                                    throw new Exception("Error getting APX 1.0 schedule status: " +
                                                        scheduleStatusResponse.DisplayMessage);
                                _logger.Trace(
                                    $"[APX 1.0 Recurring Payments] [{_syncJobName}] Obtained APX 1.0 schedule status from APX");

                                // Takes the entry that comes first when ordered by PaymentDate
                                // descending and keeps its date part; with no successful payments
                                // it is Utility.NullDate, the baseline for the failing and failed
                                // comparisons.
                                DateTime latestSuccessfulPaymentDate =
                                    successfulScheduledPayments.Any()
                                        ? Convert.ToDateTime(
                                            successfulScheduledPayments.OrderByDescending(
                                                x => x.PaymentDate).FirstOrDefault().PaymentDate).Date
                                        : Utility.NullDate;

                                _logger.Trace(
                                    string.Format(
                                        "[APX 1.0 Recurring Payments] [{0}] Recent successful payment date is {1}",
                                        _syncJobName, latestSuccessfulPaymentDate));
                                _logger.Trace(
                                    $"[APX 1.0 Recurring Payments] [{_syncJobName}] Updating APX 1.0 payment schedule with schedule status obtained from APX.");
                                UpdatePaymentScheduleWithScheduleStatus(schedule, scheduleStatusResponse,
                                                                        latestSuccessfulPaymentDate, apxSubmit);

                                // Saved only after the status update succeeds; an exception from
                                // the failing or failed lookups leaves the schedule unsaved, while
                                // payments created above stay saved.
                                scheduleRepository.Save(schedule);
                                _logger.Trace($"[APX 1.0 Recurring Payments] [{_syncJobName}] Saved APX 1.0 payment schedule.");

                                // Checked after every schedule, and the flag carries over between
                                // schedules, so the migration call can run more than once in a
                                // single run when any schedule in the list has FailedMigration
                                // set.
                                if (migratingFromAPX20)
                                {
                                    if (schedules.Where(x => x.FailedMigration).Any())
                                    {
                                        _logger.Trace($"[APX 1.0 Recurring Payments] [{_syncJobName}] Migrating failed APX 1.0 recurring schedules.");
                                        Utility.MigrateRecurringPayments();
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // Logged at Debug level and the loop continues with the next schedule.
                            _logger.Debug(
                                "[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Something failed for APX 1.0 scheudle with APX ID =" + schedule.APXScheduleIdentifier +
                                ". Logging error.", ex);
                        }
                    }
                }
            }

            // Refresh client payments if new payments were created.
            if (paymentIDsToRefresh.Any())
            {
                // The enqueue runs on a separate task that is not awaited, so JobTask finishes
                // without waiting for it; every ID created in this run goes in one message.
                Task.Run(() => 
                    _transportListener.EnqueueMessage(
                        new TransportMessage<RefreshNewOTPayments>
                        {
                            To = TransportClientType.CorpApp,
                            RespondBackTo = Guid.Empty,
                            Message = new RefreshNewOTPayments { NewPaymetnIDs = paymentIDsToRefresh }
                        }));
            }

            // Stops the timer and clears the running flag before logging the elapsed time.
            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;
            _logger.Trace(
                string.Format(
                    "[APX 1.0 Recurring Payments] [{0}] Recurring payment download job finished. Elapsed Runtime [{1}]",
                    _syncJobName, _runtimeTimer.Elapsed));
        }

        /// <summary>
        /// Returns the matching payment type ID only when the description yields exactly one type;
        /// zero matches or two or more matches both give 0.
        /// </summary>
        private int GetPayNowPaymentTypeIDfromDescription(string description)
        {
            int paymentTypeID = 0;
            using (PaymentTypeManager types = new PaymentTypeManager(description))
            {
                if (types.Count() == 1)
                    paymentTypeID = types.FirstOrDefault().PaymentTypeID;
            }

            return paymentTypeID;
        }

        /// <summary>
        /// Overwrites the schedule's end date, next payment date, number of payments, amounts and
        /// status flags from the status response. For an active schedule it also requests failing
        /// and, when needed, failed payments. A non-zero return code from those requests throws,
        /// and the caller's per-schedule catch handles it.
        /// </summary>
        private void UpdatePaymentScheduleWithScheduleStatus(APXRecurringPaymentSchedule paymentSchedule,
                                                             APXRecurringPaymentScheduleStatusResponse scheduleStatusResponse,
                                                             DateTime recentSuccessfulPaymentDate,
                                                             APXRecurringPayments recurringPayment)
        {
            PaymentScheduleResponse paymentScheduleResponse = scheduleStatusResponse.Item.PaymentSchedule;
            PaymentScheduleStatusResponse paymentScheduleStatusResponse = scheduleStatusResponse.Item.PaymentScheduleStatus;

            // The conversion is not guarded here, so an unparseable last payment date throws to
            // the caller.
            paymentSchedule.EndDate = Convert.ToDateTime(paymentScheduleResponse.LastPaymentDate).Date;
            _logger.Trace(string.Format("[APX 1.0 Recurring Payments] [{0}] Updated schedule end date to {1}", _syncJobName, paymentSchedule.EndDate));

            try
            {
                // Only this conversion is guarded: the null marker or any text that fails to
                // convert gives Utility.NullDate.
                if (paymentScheduleStatusResponse.NextScheduledPaymentDate == APXRecurringNullDate)
                {
                    paymentSchedule.NextPaymentDate = Utility.NullDate;
                }
                else
                {
                    paymentSchedule.NextPaymentDate =
                        Convert.ToDateTime(paymentScheduleStatusResponse.NextScheduledPaymentDate).Date;
                }
            }
            catch (Exception ex)
            {
                _logger.Debug(
                    "[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Failed to convert next payment date.", ex);
                paymentSchedule.NextPaymentDate = Utility.NullDate;
            }
            _logger.Trace(string.Format("[APX 1.0 Recurring Payments] [{0}] Updated next payment date to {1}", _syncJobName, paymentSchedule.NextPaymentDate));

            paymentSchedule.NumberOfPayments = paymentScheduleStatusResponse.NumberOfPayments;
            _logger.Trace(string.Format("[APX 1.0 Recurring Payments] [{0}] Updated number of payments to {1}", _syncJobName, paymentSchedule.NumberOfPayments));

            // Amounts arrive in hundredths: a total of 120000 becomes 1200 and a payment amount of
            // 10000 becomes 100.
            paymentSchedule.TotalAmount = Convert.ToDouble(paymentScheduleStatusResponse.TotalAmount)/100;
            _logger.Trace(string.Format("[APX 1.0 Recurring Payments] [{0}] Updated total amount to {1}", _syncJobName, paymentSchedule.TotalAmount));

            paymentSchedule.PaymentAmount = Convert.ToDouble(paymentScheduleStatusResponse.PaymentAmount)/100;
            _logger.Trace(string.Format("[APX 1.0 Recurring Payments] [{0}] Updated payment amount to {1}", _syncJobName, paymentSchedule.PaymentAmount));

            _logger.Trace(string.Format("[APX 1.0 Recurring Payments] [{0}] APX 1.0 schedule status is {1}", _syncJobName, paymentScheduleStatusResponse.Status));
            // An active schedule clears completed, suspended, suspension pending and expired;
            // failing and failed are decided from the payment lists below.
            if (paymentScheduleStatusResponse.Status == (int)APXUtility.APXScheduleStatus.Active)
            {
                // Active 0
                _logger.Trace("[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Checking schedule active status");
                paymentSchedule.Completed = false;
                paymentSchedule.Suspended = false;
                paymentSchedule.SuspensionPending = false;
                paymentSchedule.Expired = false;

                // check if failing - old payment object has different logic where you cannot really tell if it's failing or failed
                // - can only get failing and failed data per schedule and not with the schedule status... 
                // - if failing:
                //		- download failing payments and get a failing payments list
                //		- the last failing payment date is then the failing date (days failing - 1 are added)
                //		- then check if the failing date is greater than the most recent successful payment date.
                //      - if so, then:
                //      - change the schedule status to "failing"
                // - else: (if not failing)
                //      - check if the schedule is failed
                //      - download failed payments and get a failed payments list
                //      - take the failed payment that is the most recent payment date
                //      - if the failed payment date is greater than the most recent successful payment date.
                //      - if so, then:
                //      - change the schedule status to "failed"

                APXFailingRecurringPaymentResponse failingPayments =
                    recurringPayment.OldGetFailingPayments(paymentSchedule.SelectedMerchantProfileID, paymentSchedule.APXScheduleIdentifier);
                if (failingPayments.ReturnCode != 0) throw new Exception("Error getting APX 1.0 schedule status: " + failingPayments.DisplayMessage);
                List<FailingPaymentsResponse> failingScheduledPayments = failingPayments.Item.ScheduledPaymentList;
                // Only the first failing entry is used. DaysFailing 3 gives a failing date of its
                // scheduled date plus 2 days; DaysFailing 1 or less uses the scheduled date
                // itself; an empty list gives Utility.NullDate.
                int daysFailing = failingScheduledPayments.Any() ? failingScheduledPayments.FirstOrDefault().DaysFailing - 1 : 0;
                DateTime failingDate = failingScheduledPayments.Any()
                                            ? daysFailing > 0
                                                ? Convert.ToDateTime(
                                                    failingScheduledPayments.FirstOrDefault().ScheduledPaymentDate)
                                                        .AddDays(daysFailing)
                                                : Convert.ToDateTime(
                                                    failingScheduledPayments.FirstOrDefault().ScheduledPaymentDate)
                                            : Utility.NullDate;

                // Failing wins when the failing date is after the latest success, and in that case
                // the failed list is never requested.
                if (failingScheduledPayments.Any() && failingDate > recentSuccessfulPaymentDate)
                {
                    // failing
                    _logger.Trace("[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Changing APX 1.0 schedule status to Failing");
                    paymentSchedule.Failing = true;
                    paymentSchedule.Failed = false;
                }
                else
                {
                    // Requested only when the schedule is not judged failing.
                    APXFailedRecurringPaymentResponse failedPayments =
                        recurringPayment.OldGetFailedPayments(paymentSchedule.SelectedMerchantProfileID, paymentSchedule.APXScheduleIdentifier);
                    if (failedPayments.ReturnCode != 0) throw new Exception("Error getting APX 1.0 schedule status: " + failedPayments.DisplayMessage);
                    List<FailedPaymentsResponse> failedScheduledPayments = failedPayments.Item.ScheduledPaymentList;
                    // Takes the entry that comes first when ordered by ScheduledPaymentDate
                    // descending and keeps its date part; an empty list gives Utility.NullDate.
                    DateTime failedDate = failedScheduledPayments.Any()
                                              ? Convert.ToDateTime(
                                                  failedScheduledPayments.OrderByDescending(
                                                      x => x.ScheduledPaymentDate).FirstOrDefault().
                                                      ScheduledPaymentDate).Date
                                              : Utility.NullDate;

                    // With no failed payments and no successes both dates are Utility.NullDate;
                    // that is not greater, so the schedule stays active.
                    if (failedDate > recentSuccessfulPaymentDate)
                    {
                        // failed
                        _logger.Trace("[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Changing APX 1.0 schedule status to Failed");
                        paymentSchedule.Failed = true;
                        paymentSchedule.Failing = false;
                    }
                    else
                    {
                        // active
                        paymentSchedule.Failing = false;
                        paymentSchedule.Failed = false;
                    }
                }
            }
            else if (paymentScheduleStatusResponse.Status == (int)APXUtility.APXScheduleStatus.Completed &&
                     paymentSchedule.NumberOfSuccessfulPayments == paymentSchedule.NumberOfPayments)
            {
                // Completed (all payments are successful and all scheduled payments have been completed)
                _logger.Trace("[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Changing APX 1.0 schedule status to Completed.");
                // A completed schedule has no next payment, and the upcoming-schedule query skips
                // it because Completed is true.
                paymentSchedule.NextPaymentDate = Utility.NullDate;
                paymentSchedule.Completed = true;
                paymentSchedule.Suspended = false;
                paymentSchedule.SuspensionPending = false;
                paymentSchedule.Expired = false;
                paymentSchedule.Failing = false;
                paymentSchedule.Failed = false;
            }
            else if (paymentScheduleStatusResponse.Status == (int)APXUtility.APXScheduleStatus.Suspended)
            {
                // suspended (in APX, set to Terminated by the merchant)
                _logger.Trace("[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Changing APX 1.0 schedule status to Suspended.");
                // Each non-active branch sets exactly one status flag and clears the other five; a
                // status matching no branch leaves every flag unchanged.
                paymentSchedule.Suspended = true;
                paymentSchedule.Completed = false;
                paymentSchedule.SuspensionPending = false;
                paymentSchedule.Expired = false;
                paymentSchedule.Failing = false;
                paymentSchedule.Failed = false;
            }
            else if (paymentScheduleStatusResponse.Status == (int)APXUtility.APXScheduleStatus.SuspensionPending)
            {
                // suspension pending (part of suspended)
                _logger.Trace("[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Changing APX 1.0 schedule status to Suspended but APX status is suspension pending.");
                // Kept separate from Suspended so the pending state can be told apart from a
                // finished suspension.
                paymentSchedule.SuspensionPending = true;
                paymentSchedule.Suspended = false;
                paymentSchedule.Completed = false;
                paymentSchedule.Expired = false;
                paymentSchedule.Failing = false;
                paymentSchedule.Failed = false;
            }
            else if (paymentScheduleStatusResponse.Status == (int)APXUtility.APXScheduleStatus.Expired)
            {
                // expired
                _logger.Trace("[APX 1.0 Recurring Payments] [" + this._syncJobName + "] Changing APX 1.0 schedule status to Expired.");
                // Expired schedules are also skipped by the upcoming-schedule query on later runs.
                paymentSchedule.Expired = true;
                paymentSchedule.Completed = false;
                paymentSchedule.Suspended = false;
                paymentSchedule.SuspensionPending = false;
                paymentSchedule.Failing = false;
                paymentSchedule.Failed = false;
            }
        }
    }
}
