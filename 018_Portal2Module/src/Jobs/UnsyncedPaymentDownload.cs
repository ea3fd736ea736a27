/*
 * Polls the APX payment service for transactions not yet synced, turns each one into a local
 * payment, and tells connected portal web service clients which payments and invoices changed.
 * Start builds a job that reschedules itself: its condition compares the clock with
 * _nextJobRunTime, and each finished run pushes that time ten minutes ahead and re-enqueues the
 * job until Stop cancels it. JobTask sorts every transaction into recurring, PayNow invoice,
 * retainer or duplicate handling, and hands each kind to its own Create method. Each Create method
 * opens and disposes its own repositories from the injected factories. The IDs they return are
 * collected and sent as one refresh message at the end of the run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using Common.Logging;
using AlneBex.DAL.Optimizations;
using AlneBex.DAL.Repositories;
using AlneBex.Jobs;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Portal2Transport.ToClient;
using LinqLayer;
using ReportsGenerator;
using System.Threading.Tasks;
using AlneBex.Client.Transport;

namespace Portal2.Module.Jobs
{
	public class UnsyncedPaymentDownload
	{
		/// <summary>
		/// Times a single JobTask run. It is reset and restarted when each run begins, and stopped
		/// and logged only when the run created payments.
		/// </summary>
		private readonly System.Diagnostics.Stopwatch _runtimeTimer;
		private readonly ILog _logger = null;
		private readonly Func<IJob> _jobFactory = null;
		/// <summary>
		/// Repositories are held as factories so that each method can open a fresh repository
		/// inside a using block and dispose of it when that unit of work ends.
		/// </summary>
		private readonly Func<IAPXRecurringPaymentScheduleRepository> _apxRecurringPaymentScheduleRepositoryFactory = null;
		private readonly Func<IPaymentRepository> _paymentRepositoryFactory = null;
		/// <summary>
		/// Receives the refresh messages queued at the end of JobTask.
		/// </summary>
		private readonly ITransportListener _transportListener = null;
		private readonly Func<IInvoiceRepository> _invoiceRepositoryFactory = null;
		private readonly Func<IPaymentInvoiceRepository> _paymentInvoiceRepository = null;
		private readonly Func<IRetainerRequestRepository> _retainerRequestRepository = null;

		/// <summary>
		/// Optimization profile passed to the payment-invoice query in CreatePayNowPayment.
		/// </summary>
		private IOptimizationProfile _paymentInoivceOptimization { get; set; }
		private const string APXRecurringNullDate = "1900-01-01";
		private IJob _UnsyncedPaymentDownloadJob = null;
		private string _syncJobName = string.Empty;
		/// <summary>
		/// Earliest time the job's condition lets a run begin. StartNow moves it into the past, and
		/// each finished run sets it ten minutes ahead.
		/// </summary>
		private DateTime _nextJobRunTime;

		/// <summary>
		/// Set true when JobTask begins. It goes back to false in the job's OnAnyResult handler,
		/// and also at the end of JobTask when payments were created.
		/// </summary>
		public bool IsJobCurrentlyRunning { get; set; }
		/// <summary>
		/// True from the end of Start until a canceled run clears it together with the job
		/// reference.
		/// </summary>
		public bool HasJobStarted { get; set; }

		public UnsyncedPaymentDownload(Common.Logging.ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory,
			Func<IAPXRecurringPaymentScheduleRepository> apxRecurringPaymentScheduleRepositoryFactory,
			Func<IPaymentRepository> paymentRepositoryFactory, ITransportListener transportListener,
			Func<IInvoiceRepository> invoiceRepositoryFactory, Func<IPaymentInvoiceRepository> paymentInvoiceRepository,
			Func<IRetainerRequestRepository> retainerRequestRepository, IOptimizationProfile paymentInoivceOptimization)
		{
			_logger = loggerFactory.GetLogger(GetType());
			_jobFactory = jobFactory;
			_apxRecurringPaymentScheduleRepositoryFactory = apxRecurringPaymentScheduleRepositoryFactory;
			_paymentRepositoryFactory = paymentRepositoryFactory;
			_transportListener = transportListener;
			_invoiceRepositoryFactory = invoiceRepositoryFactory;
			_paymentInvoiceRepository = paymentInvoiceRepository;
			_retainerRequestRepository = retainerRequestRepository;
			_runtimeTimer = new System.Diagnostics.Stopwatch();
			// The first run time comes from Portal2Utility.nullDate, so whether the first run
			// starts at once depends on how that value compares with the clock.
			_nextJobRunTime = Portal2Utility.nullDate;
			this.IsJobCurrentlyRunning = false;
			this.HasJobStarted = false;
			this._syncJobName = "UnsyncedPaymentDownloadJob";
			this._paymentInoivceOptimization = paymentInoivceOptimization;
		}

		public void Start()
		{
			this._logger.Trace(String.Format("[{0}] Creating recurring payment download job.", this._syncJobName));
			// The job built here is the one whose Canceled flag and Enqueue the handlers below
			// read and call, through the stored field.
			this._UnsyncedPaymentDownloadJob = this._jobFactory.Invoke();
			this._UnsyncedPaymentDownloadJob.SetName(this._syncJobName).
				ExecuteOnCondition(() =>
									{
										// The condition is checked against the end time of the
										// previous run, so runs are spaced by a fixed gap after
										// each finish rather than kept to a fixed timetable.
										var isTrue = DateTime.Now >= this._nextJobRunTime;
										if (isTrue)
											this._logger.Trace(String.Format("[{0}] Condition for recurring payment download job is true. Job will start to run.", this._syncJobName));
										return (isTrue);
									}).
				SetWork(() => this.JobTask()).
				OnFaulted(task => this._logger.Debug(String.Format("[{0}] Recurring payment download job faulted unexpectedly.", this._syncJobName), task.Exception)).
				OnAnyResult((task) =>
								{
									this.IsJobCurrentlyRunning = false;
									// A canceled job is dropped and not re-enqueued, which ends
									// the loop; Start must be called again to resume polling.
									if (this._UnsyncedPaymentDownloadJob.Canceled)
									{
										this._logger.Trace(String.Format("[{0}] Canceling recurring payment download job.", this._syncJobName));
										this.HasJobStarted = false;
										this._UnsyncedPaymentDownloadJob = null;
									}
									else
									{											
										// Every non-canceled result reaches this branch, including
										// a faulted run, so a run that ended at 10:00:00 becomes
										// eligible again at 10:10:00 whether or not JobTask threw.
										this._nextJobRunTime = DateTime.Now.AddMinutes(10);
										this._logger.Trace(String.Format("[{0}] Next job run time is at {1} local time.", this._syncJobName, this._nextJobRunTime.ToString()));
										this._logger.Trace(String.Format("[{0}] Enqueuing recurring payment download job.", this._syncJobName));
										this._UnsyncedPaymentDownloadJob.Enqueue();
									}
								}).
				OnCompleted(task => this._logger.Trace(String.Format("[{0}] Recurring payment download job completed.", this._syncJobName))).
				OnCanceled(task => this._logger.Trace(String.Format("[{0}] Canceling recurring payment download job.", this._syncJobName))).
				Enqueue();
			// Set only after the job has been configured and enqueued.
			this.HasJobStarted = true;
		}

		/// <summary>
		/// Dereferences the stored job directly, so it needs Start to have run and the job not yet
		/// cleared by a canceled run. The actual shutdown happens in the OnAnyResult handler, which
		/// sees Canceled and does not re-enqueue.
		/// </summary>
		public void Stop()
		{
			this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Cancel Requested.", this._syncJobName));
			this._UnsyncedPaymentDownloadJob.Cancel();
		}

		public void StartNow()
		{
			// Puts the run time thirty seconds in the past so the already queued job's condition
			// passes at its next check. Nothing is enqueued here, so this only has an effect while
			// the job created by Start is alive.
			this._nextJobRunTime = DateTime.Now.AddSeconds(-30);
		}

		public void JobTask()
		{
			this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Starting recurring payment download job.", this._syncJobName));
			this.IsJobCurrentlyRunning = true;
			// Reset comes before Start so that Elapsed covers only this run and not earlier ones.
			this._runtimeTimer.Reset();
			this._runtimeTimer.Start();
			var paymentIDsToRefresh = new List<int>();
			var invoiceIDsToRefresh = new List<int>();
			using (var linqLayerApxPayments = new APXPayments())
			{
				// get unsynced transactions
				var linqLayerMerchantID = MyCompany.get_Cache(0).MyCompany2.APXMerchantID;
				this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Getting unsynced recurring payments from APX.", this._syncJobName));
				var apxTransactions = linqLayerApxPayments.GetUnsyncedTransactions(linqLayerMerchantID).unsyncedTransactions;
				// When there are no unsynced transactions, no repository is opened and both ID
				// lists stay empty, so no refresh message is sent.
				if (apxTransactions.Any())
				{
					this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Unsynced payments found.", this._syncJobName));
					using (var invoiceRepository = this._invoiceRepositoryFactory.Invoke())
					{
						using (var retainerRequestRepository = this._retainerRequestRepository.Invoke())
						{
							this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Getting PayNow invoices from the DB.", this._syncJobName));
							// Candidates are invoices with a non-empty PayNow token and link whose
							// paid flag is null or false. The list is held in memory and shrinks
							// as transactions consume its tokens.
							List<Invoice> payNowInvoices = invoiceRepository.Get(x => x.tblInvoices.Where(y => y.fldPayNowToken != null && y.fldPayNowToken != string.Empty && y.PayNowLink != null && y.PayNowLink != string.Empty && (y.fldPayNowIsPaid == null || y.fldPayNowIsPaid.HasValue && y.fldPayNowIsPaid.Value == false))).ToList();
							this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Getting retainer requests from the DB.", this._syncJobName));
							// Unpaid retainer requests are matched by PayNow token in the same
							// in-memory way.
							List<RetainerRequest> retainerRequests = retainerRequestRepository.Get(x => x.tblRetainerRequests.Where(y => y.PayNowIsPaid == false)).ToList();
							/* look at all the transactions - should only 
							 * 1) recurring payments 
							 * 2) matched payNow payments 
							 * 3) retainer 
							 * 4) duplicate payments
							 * If not one of the above -> previous normal programming issue
							 */
							foreach (APXTransaction transaction in apxTransactions)
							{
								// Branch order decides the kind. The recurring flag wins even when
								// the token also matches an invoice; then invoice tokens are
								// checked, then retainer tokens, and anything left over is created
								// as a duplicate. Each branch catches its own exceptions, so a
								// failing transaction is only logged and the loop moves on to the
								// next one.
								if (transaction.isRecurringPayment)
								{
									try
									{
										var paymentID = this.CreateRecurringPayment(transaction);
										paymentIDsToRefresh.Add(paymentID);
									}
									catch (Exception ex)
									{
										this._logger.Debug(String.Format("[APX Unsynced Payments] [{0}] Failed to create recurring payment for APX transaction ID = {1}", this._syncJobName, transaction.transactionId), ex);
									}
								}
								else if (payNowInvoices.Any(x => x.PayNowToken == transaction.payNowTokenId))
								{
									try
									{
										var invoice = payNowInvoices.Where(x => x.PayNowToken == transaction.payNowTokenId).FirstOrDefault();
										var payNowTransaction = apxTransactions.Where(x => x.payNowTokenId == invoice.PayNowToken).FirstOrDefault();
										var invoiceID = 0;
										var paymentID = 0;
										(invoiceID, paymentID) = this.CreatePayNowPayment(invoice, payNowTransaction);
										paymentIDsToRefresh.Add(paymentID);
										invoiceIDsToRefresh.Add(invoiceID);
									}
									catch (Exception ex)
									{
										payNowInvoices.RemoveAll(x => x.PayNowToken == transaction.payNowTokenId);
										this._logger.Debug(String.Format("[APX Unsynced Payments] [{0}] Failed to create PayNow payment or upload the new application to portal 2 or update the invoice to portal 2", this._syncJobName), ex);
									}
									// The matched invoice is removed whether or not creation
									// succeeded. For example, with two transactions carrying token
									// T, the first pays the invoice and the second falls through
									// to the retainer check and, failing that, becomes a duplicate
									// payment.
									payNowInvoices.RemoveAll(x => x.PayNowToken == transaction.payNowTokenId);
								}
								else if (retainerRequests.Any(x => x.PayNowToken == transaction.payNowTokenId))
								{
									try
									{
										var paymentID = this.CreateRetainerPayment(transaction);
										paymentIDsToRefresh.Add(paymentID);
									}
									catch (Exception ex)
									{
										retainerRequests.RemoveAll(x => x.PayNowToken == transaction.payNowTokenId);
										this._logger.Debug(String.Format("[APX Unsynced Payments] [{0}] Failed to create retainer for APX transaction ID = {1}", this._syncJobName, transaction.transactionId), ex);
									}
									// Removing the matched retainer request has the same effect: a
									// later transaction with the same token falls through to
									// duplicate handling.
									retainerRequests.RemoveAll(x => x.PayNowToken == transaction.payNowTokenId);
								}
								else
								{
									this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Duplicate payment found.", this._syncJobName));
									try
									{
										var paymentID = this.CreateDuplicatePayment(transaction);
										paymentIDsToRefresh.Add(paymentID);
									}
									catch (Exception ex)
									{
										this._logger.Debug(String.Format("[APX Unsynced Payments] [{0}] Failed to create duplicate payment for APX transaction ID = {1}", this._syncJobName, transaction.transactionId), ex);
									}
								}
							}
						}
					}
				}
			}
			// Messages go out only when at least one payment was created. The combined message is
			// used when a PayNow invoice was paid; otherwise only the new payment IDs are sent.
			if (paymentIDsToRefresh.Any())
			{
				this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Sending refresh messages to all connected OTW clients.", this._syncJobName));
				if (invoiceIDsToRefresh.Any())
				{
					// Task.Run queues the enqueue call on the thread pool without awaiting it, so
					// JobTask returns without waiting for delivery. The ID lists are captured by
					// the lambda and not changed afterwards.
					Task.Run(() => this._transportListener.EnqueueMessage(new TransportMessage<RefreshOTInvoicesAndPaymentsMessage>
					{
						To = TransportClientType.PortalWebService,
						RespondBackTo = Guid.Empty,
						Message = new RefreshOTInvoicesAndPaymentsMessage { InvoiceIDs = invoiceIDsToRefresh, PaymentIDs = paymentIDsToRefresh }
					}));
				}
				else
				{
					Task.Run(() => this._transportListener.EnqueueMessage(new TransportMessage<RefreshNewOTPayments>
					{
						To = TransportClientType.PortalWebService,
						RespondBackTo = Guid.Empty,
						Message = new RefreshNewOTPayments { NewPaymetnIDs = paymentIDsToRefresh }
					}));
				}
				// Stopping the timer, resetting the flag and logging the finish happen only in
				// this branch. A run that created no payments leaves the flag to the OnAnyResult
				// handler.
				this._runtimeTimer.Stop();
				this.IsJobCurrentlyRunning = false;
				this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Recurring payment download job finished. Elapsed Runtime [{1}]", this._syncJobName, this._runtimeTimer.Elapsed));
			}
		}

		/// <summary>
		/// Creates and saves one local payment for a recurring transaction and returns its ID. It
		/// throws when no contact carries the transaction's payer ID, which the caller catches and
		/// logs.
		/// </summary>
		private int CreateRecurringPayment(LinqLayer.APXTransaction transaction)
		{
			this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Recurring payment found.", this._syncJobName));
			using (var linqLayerApxPayments = new APXPayments())
			{
				using (var paymentRepository = this._paymentRepositoryFactory.Invoke())
				{
					this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Starting to create new OTW payment.", this._syncJobName));
					var payment = paymentRepository.Create();
					// get the contact ID based on payer ID
					int contactID = Convert.ToInt32(LinqLayer.Utility.nz(LinqLayer.Utility.DLookup("fldContactID", "tblContacts", "APXPayerID = '" + EscapeSqlLiteral(transaction.payerId) + "'"), 0));
					if (contactID == 0) throw new Exception("Cannot find Contact for APXPayerID: " + transaction.payerId);
					// assign the payment values
					payment.ContactID = contactID;
					payment.Note = "APX Recurring Payment";
					// Example: with amount 103, originalAmount 100 and surchargeFee 3, Amount
					// becomes 100 and the note ends with "Total $103". With no surcharge, or a fee
					// of 0, Amount is amount unchanged.
					if (transaction.transferSurcharge == true && Convert.ToDouble(transaction.surchargeFee) > 0)
					{
						payment.Note += " | Surcharge applied: Total $" + transaction.amount;
						payment.Amount = Convert.ToDouble(transaction.originalAmount);
					}
					else
					{
						payment.Amount = Convert.ToDouble(transaction.amount);
					}

					payment.surchargeFee = Convert.ToDouble(transaction.surchargeFee);
					// Only the date part of the creation timestamp is kept.
					payment.PaymentDate = Convert.ToDateTime(transaction.created).Date;
					payment.APXTransactionHistoryID = transaction.transactionId;
					payment.APXMerchantProfileID = transaction.merchantId;
					payment.APXVoidable = true;
					payment.APXVoidableLastCheck = DateTime.Now;
					payment.CheckCreditCardNumber = transaction.confirmationNumber;
					payment.PaymentTypeID = Utility.GetPaymentTypeFromTransactionID(transaction.transactionId);
					// The payment is saved before the transaction is flagged as synced. If Save
					// throws, the flag stays unset and the transaction is returned again by the
					// next run's unsynced query.
					paymentRepository.Save(payment);
					this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Setting APX transaction synced flag.", this._syncJobName));
					linqLayerApxPayments.SetTransactionSyncedFlag(transaction.transactionId, MyCompany.get_Cache(0).MyCompany2.APXMerchantID);
					this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] OTW payment created with ID = {1}", this._syncJobName, payment.PaymentID));
					return payment.PaymentID;
				}
			}
		}

		/// <summary>
		/// Pays a PayNow invoice from its transaction and returns the invoice's own ID with the new
		/// payment ID. The payment-invoice ID from PayNowCreatePayment is used only for the Portal
		/// 2 upload.
		/// </summary>
		private (int, int) CreatePayNowPayment(LinqLayer.Invoice invoice, LinqLayer.APXTransaction payNowTransaction)
		{
			using (var invoiceRepository = this._invoiceRepositoryFactory.Invoke())
			{
				this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Payrix PayNow is paid. Creating OTW payment.", this._syncJobName));
				// create the payment (includes payment app)
				int newPaymentInvoiceID = 0;
				int paymentID = 0;
				var response = new APXPayNowStatusResponse
				{
					amount = payNowTransaction.amount,
					confirmationNumber = payNowTransaction.confirmationNumber,
					merchantId = payNowTransaction.merchantId,
					payerId = payNowTransaction.payerId,
					paymentDate = payNowTransaction.createdAt,
					PaymentMethodType = payNowTransaction.paymentMethodType,
					transactionId = payNowTransaction.transactionId,
					transferSurcharge = payNowTransaction?.transferSurcharge ?? false,
					originalAmount = payNowTransaction?.originalAmount,
					surchargeFee = payNowTransaction?.surchargeFee
				};
				(newPaymentInvoiceID, paymentID) = invoiceRepository.PayNowCreatePayment(invoice, response, invoice.ContactID);
				this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] PayNow payment created for invoice with ID = {1}", this._syncJobName, invoice.InvoiceID));
				// if portal 2 sync is on create payment app and update invoice
				if (invoice.Portal2ID != 0)
				{
					using (var paymentInvoiceRepository = this._paymentInvoiceRepository.Invoke())
					{
						this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Creating payment and updating the assocaited invoice on portal 2.", this._syncJobName));
						// Loads the payment-invoice row that PayNowCreatePayment just created,
						// using the optimization profile, so that it can be uploaded and then
						// saved.
						var paymentInvoice = paymentInvoiceRepository.Get(x => x.tblPaymentInvoices.Where(y => y.fldPaymentInvoiceID == newPaymentInvoiceID), null, _paymentInoivceOptimization).FirstOrDefault();
						Manager.Instance.UploadPaymentApplication(paymentInvoice, invoice.Portal2ID);
						paymentInvoiceRepository.Save(paymentInvoice);
						this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Created portal 2 payment application for invoice with ID = {1}", this._syncJobName, invoice.InvoiceID));
						// The invoice is read again from the repository after the payment is
						// created, instead of using the passed-in object, before its report stream
						// is generated and sent with the update.
						var refreshInvoice = invoiceRepository.Get(x => x.tblInvoices.Where(y => y.Portal2ID == invoice.Portal2ID)).FirstOrDefault();
						Manager.Instance.UpdateInvoiceAndPDF(refreshInvoice, ReportGenerator.GetReportStream(refreshInvoice)); // reports generator
						this._logger.Trace(String.Format("[APX Unsynced Payments] [{0}] Updated invoice with portal 2 ID = {1}", this._syncJobName, invoice.Portal2ID));
					}
				}
				return (invoice.InvoiceID, paymentID);
			}
		}

		/// <summary>
		/// Creates the retainer payment for a transaction whose token matched an unpaid retainer
		/// request, returning the payment ID from the repository. It throws when no contact has the
		/// payer ID.
		/// </summary>
		private int CreateRetainerPayment(LinqLayer.APXTransaction transaction)
		{
			this._logger.Trace("[APX Unsynced Payments] [" + this._syncJobName + "] Retainer payment found.");
			using (var retainerRequestRepository = this._retainerRequestRepository.Invoke())
			{
				this._logger.Trace("[APX Unsynced Payments] [" + this._syncJobName + "] Creating retainer.");
				// Unlike the duplicate builder, this response also carries the PayNow token and
				// the surcharge fields.
				var response = new APXPayNowStatusResponse
				{
					amount = transaction.amount,
					confirmationNumber = transaction.confirmationNumber,
					merchantId = transaction.merchantId,
					payerId = transaction.payerId,
					paymentDate = transaction.createdAt,
					PaymentMethodType = transaction.paymentMethodType,
					transactionId = transaction.transactionId,
					payNowTokenId = transaction.payNowTokenId,
					transferSurcharge = transaction?.transferSurcharge ?? false,
					originalAmount = transaction?.originalAmount,
					surchargeFee = transaction?.surchargeFee
				};
				// get the contact ID based on payer ID
				var contactID = Convert.ToInt32(LinqLayer.Utility.nz(LinqLayer.Utility.DLookup("fldContactID", "tblContacts", "APXPayerID = '" + EscapeSqlLiteral(transaction.payerId) + "'"), 0));
				if (contactID == 0) throw new Exception("Cannot find Contact for APXPayerID: " + transaction.payerId);
				return retainerRequestRepository.RetainerRequestCreatePayment(response, contactID);
			}
		}

		/// <summary>
		/// Records a transaction that matched no open invoice or retainer as a payment with no
		/// invoice, passing null in place of the invoice. It returns only the payment ID and
		/// discards the payment-invoice ID.
		/// </summary>
		private int CreateDuplicatePayment(LinqLayer.APXTransaction transaction)
		{
			using (var invoiceRepository = this._invoiceRepositoryFactory.Invoke())
			{
				this._logger.Trace("[APX Unsynced Payments] [" + this._syncJobName + "] Creating OTW payment.");
				// create the payment (includes payment app)
				var response = new APXPayNowStatusResponse
				{
					amount = transaction.amount,
					confirmationNumber = transaction.confirmationNumber,
					merchantId = transaction.merchantId,
					payerId = transaction.payerId,
					paymentDate = transaction.createdAt,
					PaymentMethodType = transaction.paymentMethodType,
					transactionId = transaction.transactionId
				};
				// get the contact ID based on payer ID
				var contactID = Convert.ToInt32(LinqLayer.Utility.nz(LinqLayer.Utility.DLookup("fldContactID", "tblContacts", "APXPayerID = '" + EscapeSqlLiteral(transaction.payerId) + "'"), 0));
				if (contactID == 0) throw new Exception("Cannot find Contact for APXPayerID: " + transaction.payerId);
				int paymentID = 0;
				int newPaymentInvoiceID = 0;
				(newPaymentInvoiceID, paymentID) = invoiceRepository.PayNowCreatePayment(null, response, contactID);
				return paymentID;
			}
		}

		/// <summary>
		/// Null becomes empty and each single quote is doubled, so "ab'c" becomes "ab''c" and stays
		/// inside the quoted literal of the lookup criteria.
		/// </summary>
		private static string EscapeSqlLiteral(string value)
		{
			return (value ?? string.Empty).Replace("'", "''");
		}
	}
}
