using LinqLayer;
using AlneBex.Client.Transport;
using AlneBex.DAL.Repositories;
using AlneBex.ServiceModel;
using AlneBex.ServiceModel.Transport.Portal2Transport;
using AlneBex.ServiceModel.Transport.Portal2Transport.ToClient;
using AlneBex.ServiceModel.Transport;
using ServiceRegistryHelper;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;

namespace Portal2.Module.Jobs
{
    /// <summary>
    /// This job downloads recurring payments.
    /// </summary>
    public class RecurringPaymentDownload
    {
        #region Properties
        /// <summary>
        /// Indicates whether the job is currently running
        /// </summary>
        public bool IsJobCurrentlyRunning { get; set; }

        /// <summary>
        /// Indicates whether the job has been started
        /// </summary>
        public bool HasJobStarted { get; set; }

        /// <summary>
        /// Logger
        /// </summary>
        private readonly Common.Logging.ILog _logger = null;
        /// <summary>
        /// This is the factory to generate task jobs
        /// </summary>
        private readonly Func<AlneBex.Jobs.IJob> _jobFactory = null;
        /// <summary>
        /// This is the apxRecurringPaymentScheduleRepository
        /// </summary>
        private readonly Func<IAPXRecurringPaymentScheduleRepository> _apxRecurringPaymentScheduleRepositoryFactory = null;
        private readonly Func<IPaymentRepository> _paymentRepositoryFactory = null;
        private readonly ITransportListener _transportListener = null;
        // Keeps track of the time elapsed while recurring Payment downloads run
        private readonly Stopwatch _runtimeTimer;

        // Time at which the job runs next
        private DateTime _nextJobRunTime;
        private AlneBex.Jobs.IJob _recurringPaymentDownloadJob = null;

        private string _syncJobName = string.Empty;
        private const string APXRecurringNullDate = "1900-01-01";
        #endregion

        /// <summary>
        /// Default constructor
        /// </summary>
        /// <param name="loggerFactory"></param>
        /// <param name="apxRecurringPaymentScheduleRepositoryFactory"></param>
        /// <param name="jobFactory"></param>
        /// <param name="paymentRepositoryFactory"></param>
        public RecurringPaymentDownload(Common.Logging.ILoggerFactoryAdapter loggerFactory, Func<AlneBex.Jobs.IJob> jobFactory, Func<IAPXRecurringPaymentScheduleRepository> apxRecurringPaymentScheduleRepositoryFactory, Func<IPaymentRepository> paymentRepositoryFactory, AlneBex.Client.Transport.ITransportListener transportListener)
        {
            // Logger instantiate 
            _logger = loggerFactory.GetLogger(GetType());

            // Sets Job Factory
            _jobFactory = jobFactory;

            //Sets repository factory
            _apxRecurringPaymentScheduleRepositoryFactory = apxRecurringPaymentScheduleRepositoryFactory;

            //Sets payment repository factory
            _paymentRepositoryFactory = paymentRepositoryFactory;

            _transportListener = transportListener;
            // Sets runtimeTimer
            _runtimeTimer = new Stopwatch();
            // Sets Tasks to start at first scheduled interval
            _nextJobRunTime = Portal2Utility.nullDate;

            //Internal Status tracker
            IsJobCurrentlyRunning = false;              // this is set to true when job is actually running
            HasJobStarted = false;                      // this is set to true when we started the job

            _syncJobName = "RecurringPaymentDownloadJob";
        }

        /// <summary>
        /// Starts the job in a new task
        /// </summary>
        public void Start()
        {
            // Create Task Job
            _logger.Trace(string.Format("[{0}] Creating recurring payment download job.", _syncJobName));
            _recurringPaymentDownloadJob = _jobFactory();

            // Build task with details
            _recurringPaymentDownloadJob.SetName(_syncJobName)
                .ExecuteOnCondition(() =>
                {
                    // The job runs only once the current time reaches _nextJobRunTime. That field
                    // starts as the null date, so the first check passes immediately.
                    bool success = DateTime.Now >= _nextJobRunTime;
                    if (success)
                    {
                        _logger.Trace(string.Format("[{0}] Condition for recurring payment download job is true. Job will start to run.", _syncJobName));
                    }

                    return success;
                })
                .SetWork(() => JobTask())
                .OnFaulted((task) =>
                {
                    _logger.Debug(string.Format("[{0}] Recurring payment download job faulted unexpectedly.", _syncJobName), task.Exception);
                })
                .OnAnyResult(task =>
                {
                    IsJobCurrentlyRunning = false;

                    // Restart Job if it was canceled
                    if (_recurringPaymentDownloadJob.Canceled)
                    {
                        _logger.Trace(string.Format("[{0}] Canceling recurring payment download job.", _syncJobName));
                        HasJobStarted = false;
                        _recurringPaymentDownloadJob = null;
                        return;
                    }

                    // After each normal finish the next run is scheduled 10 minutes later and the
                    // same job is queued again. The condition below then holds it back until that
                    // time is reached.
                    _nextJobRunTime = DateTime.Now.AddMinutes(10);
                    _logger.Trace(string.Format("[{0}] Next job run time is at {1} local time.", _syncJobName, _nextJobRunTime.ToString()));

                    _logger.Trace(string.Format("[{0}] Enqueuing recurring payment download job.", _syncJobName));
                    _recurringPaymentDownloadJob.Enqueue();
                })
                .OnCompleted(task =>
                {
                    _logger.Trace(string.Format("[{0}] Recurring payment download job completed.", _syncJobName));
                })
                .OnCanceled(task =>
                {
                    _logger.Trace(string.Format("[{0}] Canceling recurring payment download job.", _syncJobName));
                })
                .Enqueue();

            HasJobStarted = true;
        }

        /// <summary>
        /// Stops the job.
        /// </summary>
        public void Stop()
        {
            _logger.Trace(string.Format("[APX Recurring Payments] [{0}] Cancel Requested.", _syncJobName));
            // This relies on Start having been called first, since the job reference is only set
            // there and is cleared again after a cancel.
            _recurringPaymentDownloadJob.Cancel();
        }

        /// <summary>
        /// Sets the Next Job Run Time to now
        /// </summary>
        public void StartNow()
        {
            // Setting the time in the past makes the next condition check pass without waiting for
            // the 10-minute interval.
            _nextJobRunTime = DateTime.Now.AddSeconds(-30);    // if someone says run now, set the time to 30 seconds ago
        }

        /// <summary>
        /// This is the task that is run by Task Job.
        /// </summary>
        public void JobTask()
        {
            List<int> paymentIDsToRefresh = new List<int>();

            // Timer used to inform how long a webcall takes
            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            // Sets job is running to true
            IsJobCurrentlyRunning = true;
            _logger.Trace(string.Format("[APX Recurring Payments] [{0}] Starting recurring payment download job.", _syncJobName));

            using (IAPXRecurringPaymentScheduleRepository apxRecurringPaymentScheduleRepository = _apxRecurringPaymentScheduleRepositoryFactory())
            {
                using (APXRecurringPayments apxRecurringPaymentsManager = new APXRecurringPayments())
                {
                    // Check whether all payment schedules must be checked
                    bool getAllSchedules = false;
                    try
                    {
                        // The setting is read from the first company registry folder in sorted
                        // order. If it cannot be read, the job falls back to due schedules only.
                        getAllSchedules = RegistryHelper.GetAllAPXRecurringPaymentSchedules(RegistryHelper.CompanyRegistryFolders().OrderBy(x => x).FirstOrDefault());
                    }
                    catch (Exception)
                    {
                        getAllSchedules = false;
                    }

                    // Retrieve active payment schedules
                    IList<APXRecurringPaymentSchedule> paymentSchedules;
                    if (getAllSchedules)
                    {
                        paymentSchedules = apxRecurringPaymentScheduleRepository.Get(x => x.tblAPXRecurringPaymentSchedules, null, null);
                    }
                    else
                    {
                        // Only schedules with a next payment date on or before today that are
                        // neither completed nor expired are loaded. A null Completed or Expired
                        // counts as not set.
                        paymentSchedules = apxRecurringPaymentScheduleRepository.Get(x => x.tblAPXRecurringPaymentSchedules.Where(y => y.NextPaymentDate.HasValue && y.NextPaymentDate.Value.Date <= DateTime.Now.Date && (!y.Completed.HasValue || (y.Completed.HasValue && y.Completed.Value == false)) && (!y.Expired.HasValue || (y.Expired.HasValue && y.Expired.Value == false))), null, null);
                    }

                    _logger.Trace(string.Format("Checking {0} APX payment schedule(s).", paymentSchedules.Count()));

                    // Run through each schedules and update it
                    foreach (var paymentSchedule in paymentSchedules)
                    {
                        // Each schedule is handled in its own try block, so a processor error or a
                        // non-zero return code on one schedule is logged and the loop moves on to
                        // the next.
                        try
                        {
                            // A fresh payment repository is created for each schedule and disposed
                            // when that schedule is finished.
                            using (IPaymentRepository paymentRepository = _paymentRepositoryFactory())
                            {

                                // Get from database payments if any
                                _logger.Trace("Checking for linked payments for payment schedule with APX ID = " + paymentSchedule.APXScheduleIdentifier);
                                var payments = paymentRepository.Get(x => x.tblPayments.Where(y => y.APXScheduleIdentifier == paymentSchedule.APXScheduleIdentifier), null, null);
                                _logger.Trace(string.Format("Found {0} linked payment(s)", payments.Count()));

                                // Request successful recurring payments from APX
                                var successfulPayments = apxRecurringPaymentsManager.OldGetSuccessfulPayments(paymentSchedule.APXScheduleIdentifier);
                                // A non-zero return code aborts this schedule before any payment
                                // is written or the schedule is saved.
                                if (successfulPayments.ReturnCode != 0)
                                    throw new Exception("Error getting successful payments: " + successfulPayments.DisplayMessage);

                                // Get list of successful payments
                                var scheduledPaymentList = successfulPayments.Item.ScheduledPaymentList;
                                _logger.Trace(string.Format("Got {0} successful payment(s) from APX.", scheduledPaymentList.Count()));

                                // Set total charged value
                                paymentSchedule.TotalCharged = Convert.ToDouble(scheduledPaymentList.Sum(x => x.PaymentAmount)) / 100;
                                _logger.Trace(string.Format("Calculated total charged amount = {0}", paymentSchedule.TotalCharged));

                                // Checks if any linked payments from the OT DB are in the response lis
                                var uniquePaymentTransactionHistoryIds = payments.Select(x => x.APXTransactionHistoryID).Distinct().ToList();
                                // Only payments whose transaction history ID is not already stored
                                // against this schedule are created, so a re-run never inserts the
                                // same processor payment twice. Example: stored IDs {11, 12},
                                // processor returns {11, 12, 13} → only 13 is downloaded.
                                if (scheduledPaymentList.Any(x => !uniquePaymentTransactionHistoryIds.Contains(x.TransactionHistoryId)))
                                {
                                    // Get list of responses that has no payments downloaded yet
                                    var newScheduledPaymentList = scheduledPaymentList.Where(x => !uniquePaymentTransactionHistoryIds.Contains(x.TransactionHistoryId)).ToList();
                                    _logger.Trace(string.Format("Downloading {0} APX payment(s) for this payment schedule.", newScheduledPaymentList.Count()));

                                    foreach (var successfulPayment in newScheduledPaymentList)
                                    {
                                        // Create Payment OT DB object
                                        var payment = paymentRepository.Create();

                                        // Save values to correspoding fields
                                        payment.ContactID = paymentSchedule.ContactID;
                                        payment.Amount = Convert.ToDouble(successfulPayment.PaymentAmount) / 100;
                                        payment.PaymentDate = Convert.ToDateTime(successfulPayment.PaymentDate).Date;

                                        payment.APXTransactionHistoryID = successfulPayment.TransactionHistoryId;
                                        payment.APXMerchantProfileID = paymentSchedule.SelectedMerchantProfileID;
                                        payment.APXVoidable = true;
                                        payment.APXVoidableLastCheck = DateTime.Now;
                                        payment.APXScheduleIdentifier = paymentSchedule.APXScheduleIdentifier;
                                        payment.CheckCreditCardNumber = "APX Recurring Payment";

                                        // SelectedPaymentMethodID must be a GUID string. If it is
                                        // not, constructing the Guid throws and the whole schedule
                                        // is skipped.
                                        using (APXPaymentInfoManager apxPaymentInfoManager = new APXPaymentInfoManager(new Guid(paymentSchedule.SelectedPaymentMethodID)))
                                        {
                                            // The payment type stays 0 when no payment info is
                                            // found for the method, or when the description does
                                            // not match exactly one payment type.
                                            payment.PaymentTypeID = 0;
                                            if (apxPaymentInfoManager.Count > 0)
                                            {
                                                var paymentType = apxPaymentInfoManager.FirstOrDefault().PaymentType;

                                                payment.PaymentTypeID = GetPayNowPaymentTypeIDfromDescription(paymentType);
                                            }

                                            // Save the payment in the DB
                                            paymentRepository.Save(payment);

                                            // Collect Id's
                                            paymentIDsToRefresh.Add(payment.PaymentID);
                                        }

                                        _logger.Trace(string.Format("OTW payment created with ID = {0}", payment.PaymentID));

                                        // Add newly added downloaded payment to payment list
                                        payments.Add(payment);
                                    }
                                }

                                // We need to to do this upate here because all payments DB objects are already created and new ones created can still be in the process to save
                                paymentSchedule.NumberOfSuccessfulPayments = payments.Count();
                                _logger.Trace(string.Format("Updating payment schedule's number of successful payments to the linked payment count = {0}.", payments.Count()));

                                // Request payment schedule status from APX
                                var scheduleStatus = apxRecurringPaymentsManager.OldRequestScheduleStatus(paymentSchedule.APXScheduleIdentifier);
                                if (scheduleStatus.ReturnCode != 0)
                                    throw new Exception("Error getting schedule status: " + scheduleStatus.DisplayMessage);
                                _logger.Trace("Obtained schedule status from APX");

                                // Get most recent successful payment date
                                DateTime recentSuccessfulPaymentDate = scheduledPaymentList.Any() ? Convert.ToDateTime(scheduledPaymentList.OrderByDescending(x => x.PaymentDate).FirstOrDefault().PaymentDate).Date : Utility.NullDate;
                                _logger.Trace(string.Format("Recent successful payment date is {0}", recentSuccessfulPaymentDate));

                                _logger.Trace("Updating payment schedule with schedule status obtained from APX.");
                                UpdatePaymentScheduleWithScheduleStatus(paymentSchedule, scheduleStatus, recentSuccessfulPaymentDate, apxRecurringPaymentsManager);

                                //Before this save, the payment schedule object must have an ID so that linked payments can set its foreign key
                                apxRecurringPaymentScheduleRepository.Save(paymentSchedule);
                                _logger.Trace("Saved payment schedule.");
                            }
                        }
                        catch (Exception ex)
                        {
                            _logger.Debug("Something failed for scheudle with APX ID =" + paymentSchedule.APXScheduleIdentifier + ". Logging error.", ex);
                        }
                    }
                }
            }

            // Clients are notified once, with the IDs of every payment created in this run. The
            // message is sent on a separate task so the job does not wait for it to be delivered.
            if(paymentIDsToRefresh.Any())
            {
                System.Threading.Tasks.Task.Run(() =>
                    {
                        _transportListener.EnqueueMessage(new TransportMessage<RefreshNewOTPayments>()
                        {
                            To = TransportClientType.OTClientW,
                            RespondBackTo = Guid.Empty,
                            Message = new RefreshNewOTPayments()
                            {
                                NewPaymetnIDs = paymentIDsToRefresh
                            }
                        });
                    });
             }
            // Task has  completed
            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;
            _logger.Trace(string.Format("[APX Recurring Payments] [{0}] Recurring payment download job finished. Elapsed Runtime [{1}]", _syncJobName, _runtimeTimer.Elapsed));
        }

        /// <summary>
        /// Gets a PayNow payment type ID based on the APX description. Returns 0 unless exactly one payment type matches.
        /// </summary>
        private int GetPayNowPaymentTypeIDfromDescription(string description)
        {
            var payNowPaymentTypeId = 0;

            using (PaymentTypeManager paymentTypeManager = new PaymentTypeManager(description))
            {
                // Zero matches or several matches both give 0.
                if (paymentTypeManager.Count() == 1)
                    payNowPaymentTypeId = paymentTypeManager.FirstOrDefault().PaymentTypeID;
            }

            return payNowPaymentTypeId;
        }

        /// <summary>
        /// Copies the processor's schedule status onto the local schedule: end and next dates,
        /// counts and amounts (converted from cents), and one status flag set with the other flags
        /// cleared. Any other status value leaves the flags as they were.
        /// </summary>
        private void UpdatePaymentScheduleWithScheduleStatus(APXRecurringPaymentSchedule paymentSchedule, APXRecurringPaymentScheduleStatusResponse scheduleStatusResponse, DateTime recentSuccessfulPaymentDate, APXRecurringPayments recurringPayment)
        {
            // Get Schedule and ScheduleStatus
            var paymentScheduleResponse = scheduleStatusResponse.Item.PaymentSchedule;
            var paymentScheduleStatusResponse = scheduleStatusResponse.Item.PaymentScheduleStatus;

            // Set end date
            paymentSchedule.EndDate = Convert.ToDateTime(paymentScheduleResponse.LastPaymentDate).Date;
            _logger.Trace(string.Format("Updated schedule end date to {0}", paymentSchedule.EndDate));

            // Try to put the next payment date on the objecs but if converting string to date fails set it to null date
            try
            {
                    // The processor uses this sentinel string for "no next payment". It is mapped
                    // to the local null date so the schedule drops out of the due filter used when
                    // not all schedules are requested.
                    if(paymentScheduleStatusResponse.NextScheduledPaymentDate == APXRecurringNullDate)
                    {
                        paymentSchedule.NextPaymentDate = Utility.NullDate;
                    }
                    else
                    {
                        paymentSchedule.NextPaymentDate = Convert.ToDateTime(paymentScheduleStatusResponse.NextScheduledPaymentDate).Date;
                    }
            }
            catch (Exception ex)
            {
                _logger.Debug("Failed to convert next payment date.", ex);
                paymentSchedule.NextPaymentDate = Utility.NullDate;
            }
            _logger.Trace(string.Format("Updated next payment date to {0}", paymentSchedule.NextPaymentDate));

            paymentSchedule.NumberOfPayments = paymentScheduleStatusResponse.NumberOfPayments;
            _logger.Trace(string.Format("Updated number of payments to {0}", paymentSchedule.NumberOfPayments));

            // Example: 50000 cents becomes 500.00.
            paymentSchedule.TotalAmount = Convert.ToDouble(paymentScheduleStatusResponse.TotalAmount) / 100;
            _logger.Trace(string.Format("Updated total amount to {0}", paymentSchedule.TotalAmount));

            paymentSchedule.PaymentAmount = Convert.ToDouble(paymentScheduleStatusResponse.PaymentAmount) / 100;
            _logger.Trace(string.Format("Updated payment amount to {0}", paymentSchedule.PaymentAmount));

            _logger.Trace(string.Format("APX schedule status is {0}", paymentScheduleStatusResponse.Status));

            // APXScheduleStatus 0 is active.
            if (paymentScheduleStatusResponse.Status == (int)APXUtility.APXScheduleStatus.Active)
            {
                _logger.Trace("Checking schedule active status");

                // Set statuses
                paymentSchedule.Completed = false;
                paymentSchedule.Suspended = false;
                paymentSchedule.SuspensionPending = false;
                paymentSchedule.Expired = false;

                // If schedule is active, check if global status is either failing or failed.
                // Request Get Failing Payments. Parse that response and retrieve the payments. Save that info in DB.
                // Request Get Failed Payments. Save that info in DB.

                // We need to check Failing first because if the schedule is failing, it still returns the last failed payment

                // Get Failing payments
                var failingPaymentsResponse = recurringPayment.OldGetFailingPayments(paymentSchedule.SelectedMerchantProfileID, paymentSchedule.APXScheduleIdentifier);
                if (failingPaymentsResponse.ReturnCode != 0)
                    throw new Exception("Error getting schedule status: " + failingPaymentsResponse.DisplayMessage);

                // Get list of failing payments
                var failingPaymentList = failingPaymentsResponse.Item.ScheduledPaymentList;

                // Number of days failing minus one
                int daysFailingMinusOne = failingPaymentList.Any() ? failingPaymentList.FirstOrDefault().DaysFailing - 1 : 0;

                // If failing date exist, add number of days failed to it to get the most recent failing date
                DateTime retryDate = failingPaymentList.Any() ? daysFailingMinusOne > 0 ? Convert.ToDateTime(failingPaymentList.FirstOrDefault().ScheduledPaymentDate).AddDays(daysFailingMinusOne) : Convert.ToDateTime(failingPaymentList.FirstOrDefault().ScheduledPaymentDate) : Utility.NullDate;

                // If the last failing date is more recent than successful payment, its failing.
                // There could be a rare scenario where the payment status is "FAILING [A RETRY IS SCHEDULED]", so we need to check date of failing payment vs date of successful payment. 
                // If failing is more recent than the successful, we know the failing is recent (meaning ad the moment, there are more than 1 failing payment, so set status to failing.
                // If a schedule is failing, it means that it is also Successful AND Failed at the same time.
                if (failingPaymentList.Any() && retryDate > recentSuccessfulPaymentDate)
                {
                    _logger.Trace("Changing schedule status to Failing");

                    // Set status to Failing
                    paymentSchedule.Failing = true;
                    paymentSchedule.Failed = false;
                }
                else
                {
                    // Get failed payments
                    var failedPaymentResponse = recurringPayment.OldGetFailedPayments(paymentSchedule.SelectedMerchantProfileID, paymentSchedule.APXScheduleIdentifier);
                    if (failedPaymentResponse.ReturnCode != 0)
                        throw new Exception("Error getting schedule status: " + failedPaymentResponse.DisplayMessage);

                    // Get list of failed payments
                    var failedPaymentList = failedPaymentResponse.Item.ScheduledPaymentList;

                    // If failed payment exist and the last failed payment is more recent than the last successful, failed is true
                    DateTime lastFailedDate = failedPaymentList.Any() ? Convert.ToDateTime(failedPaymentList.OrderByDescending(x => x.ScheduledPaymentDate).FirstOrDefault().ScheduledPaymentDate).Date : Utility.NullDate;
                    // With no failed payments, lastFailedDate is the null date and never exceeds
                    // the success date, so both flags are cleared.
                    if (lastFailedDate > recentSuccessfulPaymentDate)
                    {
                        _logger.Trace("Changing schedule status to Failed");

                        // Set status to failed
                        paymentSchedule.Failed = true;
                        paymentSchedule.Failing = false;
                    }
                    else
                    {
                        paymentSchedule.Failing = false;
                        paymentSchedule.Failed = false;
                    }
                }
            }
            // APXScheduleStatus 1 is completed, but we need to check completed to make sure all the payment were downloaded. If for some reason they are not, check again next download job round.
            else if (paymentScheduleStatusResponse.Status == (int)APXUtility.APXScheduleStatus.Completed && paymentSchedule.NumberOfSuccessfulPayments == paymentSchedule.NumberOfPayments)
            {
                _logger.Trace("Changing schedule status to Completed.");

                // Set next payment date 
                paymentSchedule.NextPaymentDate = Utility.NullDate;

                // Set statuses
                paymentSchedule.Completed = true;
                paymentSchedule.Suspended = false;
                paymentSchedule.SuspensionPending = false;
                paymentSchedule.Expired = false;
                paymentSchedule.Failing = false;
                paymentSchedule.Failed = false;
            }
            // APXScheduleStatus 3 is suspension pending. Needs to be here to show the user that users one is pending suspension.
            else if (paymentScheduleStatusResponse.Status == (int)APXUtility.APXScheduleStatus.SuspensionPending)
            {
                _logger.Trace("Changing schedule status to Suspended but APX status is suspension pending.");

                // Set statuses
                paymentSchedule.SuspensionPending = true;
                paymentSchedule.Suspended = false;
                paymentSchedule.Completed = false;
                paymentSchedule.Expired = false;
                paymentSchedule.Failing = false;
                paymentSchedule.Failed = false;
            }
            // APXScheduleStatus 4 suspended
            else if (paymentScheduleStatusResponse.Status == (int)APXUtility.APXScheduleStatus.Suspended)
            {
                _logger.Trace("Changing schedule status to Suspended.");

                // Set statuses
                paymentSchedule.Suspended = true;
                // This clears a Completed flag that may have been set on an earlier run.
                paymentSchedule.Completed = false; // Need to set this in case APX is not updated yet and everything was downlodad.
                paymentSchedule.SuspensionPending = false;
                paymentSchedule.Expired = false;
                paymentSchedule.Failing = false;
                paymentSchedule.Failed = false;
            }
            // APXScheduleStatus 5 expired
            else if (paymentScheduleStatusResponse.Status == (int)APXUtility.APXScheduleStatus.Expired)
            {
                _logger.Trace("Changing schedule status to Expired.");

                // Set statuses
                paymentSchedule.Expired = true;
                paymentSchedule.Completed = false; // Need to set this in case APX is not updated yet and everything was downlodad.
                paymentSchedule.Suspended = false;
                paymentSchedule.SuspensionPending = false;
                paymentSchedule.Failing = false; // Need to set this in case failing status was set before expiration.
                paymentSchedule.Failed = false; // Need to set this in case failed status was set before expiration.
            }
        }
    }
}
