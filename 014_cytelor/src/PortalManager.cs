/*
 * Single entry point for the portal integration. Most methods wrap a local business object in a
 * portal interface through the proxy engine, pass it to a handler resolved from a Ninject kernel,
 * and map any returned portal records to local types with the mapping service. The constructor
 * builds the kernel once, and Dispose tears it down. Authentication state comes from the user
 * authenticator, which is also given to the HTTP module. Availability and schedule notifications
 * bypass the handlers and go straight to the network room.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using Common.Logging;
using Ninject;
using Ninject.Extensions.Factory;
using Ninject.Parameters;
using otpnet;
using cytelor;
using cytelor.Business;
using cytelor.Composition;
using cytelor.Http;
using cytelor.ObjectMapping;
using cytelor.Proxy;
using cytelor.Data;
using PortalService.ServiceModel;
using LinqLayer;
using Newtonsoft.Json;

namespace cytelor
{
	public sealed class PortalManager : IPortalManager, IDisposable
	{
		/// <summary>
		/// Built on the first read of Instance, using the parameterless constructor; true makes
		/// that first creation thread-safe, so concurrent callers share one manager wired to the
		/// SQL connection string from Utility.
		/// </summary>
		private static Lazy<PortalManager> instance = new Lazy<PortalManager>(true);

		private readonly IKernel kernel;
		private readonly IProxyEngine proxy;
		private readonly IUserAuthenticator auth;
		private readonly ILog logger;
		private readonly IMappingService mapper;
		private readonly IEmployeeHandler employeeHandler;
		private readonly IFileHandler fileHandler;
		private readonly IContactHandler contactHandler;
		private readonly IProjectHandler projectHandler;
		private readonly IScheduleHandler scheduleHandler;
		private readonly IMessageHandler messageHandler;
		private readonly IInvoiceHandler invoiceHandler;
		private readonly IPaymentHandler paymentHandler;
		private readonly IHttpClient http;
		private readonly IPortalQuestionnaireHandler questionnaireHandler;
		private readonly IESignatureHandler esignHandler;
		private readonly IAPXHandler apxHandler;

		public static IPortalManager Instance
		{
			get { return instance.Value; }
		}

		/// <summary>
		/// A factory is passed on rather than a connection, so a new SqlConnection is created each
		/// time MainModule's bindings invoke it.
		/// </summary>
		public PortalManager() : this(() => new System.Data.SqlClient.SqlConnection(Utility.GetSQLConnectionString())) { }

		/// <summary>
		/// The order of steps matters: the authenticator is resolved before HttpModule is loaded
		/// because that module is constructed with it, and the handlers and HTTP client are
		/// resolved only after every module is loaded.
		/// </summary>
		public PortalManager(Func<IDbConnection> connectionFactory)
		{
			// Create a kernel for the handlers.
			kernel = new StandardKernel(new NinjectSettings { LoadExtensions = false });
			// With LoadExtensions turned off, Ninject does not discover extension modules itself,
			// so the factory module that supplies Func-based bindings has to be loaded here by
			// hand.
			kernel.Load(new FuncModule());
			kernel.Load(new MainModule(connectionFactory));
			kernel.Load(new MappingModule(Assembly.GetExecutingAssembly()));

			// Proxy object which maps local objects onto the portal interfaces.
			auth = kernel.Get<IUserAuthenticator>();
			kernel.Load(new HttpModule(auth));
			proxy = kernel.Get<IProxyEngine>();
			mapper = kernel.Get<IMappingService>();
			employeeHandler = kernel.Get<IEmployeeHandler>();
			fileHandler = kernel.Get<IFileHandler>();
			contactHandler = kernel.Get<IContactHandler>();
			projectHandler = kernel.Get<IProjectHandler>();
			scheduleHandler = kernel.Get<IScheduleHandler>();
			messageHandler = kernel.Get<IMessageHandler>();
			invoiceHandler = kernel.Get<IInvoiceHandler>();
			paymentHandler = kernel.Get<IPaymentHandler>();
			questionnaireHandler = kernel.Get<IPortalQuestionnaireHandler>();
			esignHandler = kernel.Get<IESignatureHandler>();
			apxHandler = kernel.Get<IAPXHandler>();

			// Create a logger and HTTP client for use in the manager.
			logger = kernel.Get<ILoggerFactoryAdapter>().GetLogger(GetType());
			http = kernel.Get<IHttpClient>();
		}

		public void Dispose()
		{
			// Handlers and services taken from the kernel belong to it, so this manager should not
			// be used after disposal.
			kernel.Dispose();
		}

		public void SignIn(Employee employee, string email, string password)
		{
			// The proxy intercepts interface calls and forwards them to the passed Employee
			// through the duck-typing interceptor, so the handler works against the caller's
			// object.
			employeeHandler.SignIn(proxy.Create<IEmployee>(employee), email, password);
		}

		public void SignOut(Employee employee)
		{
			employeeHandler.SignOut(proxy.Create<IEmployee>(employee));
		}

		public async Task<bool> IsAuthenticatedAsync()
		{
			// Runs the blocking token check on a thread-pool thread so UI or async callers can
			// await it.
			return await Task.Run(() => IsAuthenticated());
		}

		public bool IsAuthenticated()
		{
			try
			{
				// Authenticated means the authenticator returned a non-empty token. HTTP and
				// connection failures are logged at Info level and reported as false, while any
				// other exception reaches the caller.
				return !String.IsNullOrEmpty(auth.GetToken());
			}
			catch(HttpException ex)
			{
				logger.Info("Portal authentication failed: " + ex.Message);
				return false;
			}
			catch(System.Net.WebException e)
			{
				logger.Info("Could not connect to portal service: " + e.Message);
				return false;
			}
		}

		public string GetApiKey()
		{
			string apikey = string.Empty;
			try
			{
				// Every exception is logged at Debug level and swallowed, so callers see an empty
				// string both when the call fails and when the key is empty.
				apikey = employeeHandler.GetApiKey();
			}
			catch(Exception e)
			{
				logger.Debug(e.Message);
			}

			return apikey;
		}

		public void UpdateOrAddEmployee(Employee employee)
		{
			employeeHandler.UpdateOrAdd(proxy.Create<IEmployee>(employee));
		}

		public void DeleteEmployee(Employee employee)
		{
			employeeHandler.Delete(proxy.Create<IEmployee>(employee));
		}

		public Task<int> UploadAsync(FileInfo file, int contactID, int projectID, Action<FileTransferProgress> progressCallback, int documentID)
		{
			// The returned task's result is whatever fileHandler.Upload returns; progress
			// callbacks run on the task's thread, not the caller's.
			return Task.Factory.StartNew(() =>
			{
				// Captured by the progress lambda and local to this task, so each upload writes
				// its history row at most once.
				bool historyWritten = false;
				return fileHandler.Upload(file, contactID, projectID, (long bytesUloaded) =>
					{
						if(progressCallback != null)
						{
							// TotalBytes is read from the local file on each report; for example,
							// 4096 bytes sent of a 10000-byte file gives BytesTransferred 4096 and
							// TotalBytes 10000.
							progressCallback(new FileTransferProgress { BytesTransferred = bytesUloaded, TotalBytes = file.Length });
							// A history row is written on the first progress report, and only when a
							// callback was supplied and documentID is nonzero.
							if(documentID != 0 && !historyWritten)
							{
								historyWritten = true;
								// Records the current employee and local time; uploads started
								// without a progress callback never reach this insert.
								Utility.RunSQL("INSERT INTO tblDocumentHistory (fldDocumentID, fldEmployeeID, fldDateTime, fldType) VALUES (" + documentID + ", " + Utility.GetEmployeeID() + ", '" + DateTime.Now + "', 14)");
							}
						}
					});
			});
		}

		public void DeleteFile(int id)
		{
			fileHandler.Delete(id);
		}

		public List<PortalFile> GetFiles(Contact contact)
		{
			// ToList runs the handler query and maps each record to PortalFile right away rather
			// than lazily.
			return fileHandler.Get(proxy.Create<IContact>(contact))
				.Select(x => mapper.Map<PortalFile>(x))
				.ToList()
			;
		}

		public List<ProjectObject> GetHeirarchy(int projectID)
		{
			return projectHandler.GetHeirarchy(projectID, true);
		}
		
		public List<PortalFile> GetNewFiles(Contact contact)
		{
			return fileHandler.GetNew(proxy.Create<IContact>(contact))
				.Select(x => mapper.Map<PortalFile>(x))
				.ToList()
			;
		}

		public List<PortalFile> GetAllNewFiles()
		{
			// Same mapping as GetNewFiles, but not limited to one contact.
			return fileHandler.GetNewFromCompany()
				.Select(x => mapper.Map<PortalFile>(x))
				.ToList()
			;
		}

		public FileTransferStream DownloadFile(int portalFileID)
		{
			return new FileTransferStream(fileHandler.Download(portalFileID));
		}

		public FileTransferStream DownloadESignatureFile(int esigID)
		{
			return new FileTransferStream(esignHandler.Download(esigID));
		}

		public void UpdateOrAddProject(Project project)
		{
			projectHandler.UpdateOrAdd(proxy.Create<IProject>(project));
		}

		public int UpdateOrAddFolder(PortalFolder folder)
		{
			try
			{
				var folderOnPortal = projectHandler.GetOrAdd(folder);
				// A null from GetOrAdd becomes 0, so callers must treat 0 as "no folder on the
				// portal".
				return folderOnPortal == null ? 0 : folderOnPortal.Id;
			}
			catch (RootFolderNotFoundException e)
			{
				// A missing root folder is passed on to the caller instead of being turned into 0.
				throw e;
			}
			
		}

		public void DeleteProject(Project project)
		{
			projectHandler.Delete(proxy.Create<IProject>(project));
		}

		public void UpdateOrAddContact(Contact contact, bool setMainContact = false)
		{
			try
			{
				// The contact is saved first; payment-method sync follows only for contacts that
				// carry an APX payer ID.
				contactHandler.UpdateOrAdd(proxy.Create<IContact>(contact), setMainContact);
				if (!String.IsNullOrEmpty(contact.APXPayerID))
				{
					List<APXPaymentInfo> unsyncedPaymentMethods = contact.GetUnsyncedAPXPaymentMethods();
					if (unsyncedPaymentMethods.Count > 0)
					{
						foreach (APXPaymentInfo paymentMethod in unsyncedPaymentMethods)
						{
							// Each unsynced method is created on the portal, and its new portal ID
							// is stored on the contact at once. If a later method throws, the
							// earlier ones stay recorded and the remaining ones stay unsynced.
							int portalID = AddAPXPaymentMethod(paymentMethod);
							contact.UpdateAPXPaymentMethodPortalID(contact.APXPayerID, paymentMethod.PaymentMethodID, portalID);
						}
					}
				}
			}
			catch
			{
				throw;
			}
		}

		public void ReAddContact(Contact contact)
		{
			contactHandler.AddAgain(proxy.Create<IContact>(contact));
		}

		public void DeleteContact(Contact contact)
		{
			contactHandler.Delete(proxy.Create<IContact>(contact));
		}

		public int CheckEmailExists(string email)
		{
			return contactHandler.CheckEmailExists(email);
		}

		public void ChangeEmail(Contact contact, string newEmail)
		{
			contactHandler.ChangeEmail(proxy.Create<IContact>(contact), newEmail);
		}

		[Obsolete("This will no longer be used due to OTP-3739")]
		public void ChangePassword(Contact contact, string newPassword)
		{
			contactHandler.ChangePassword(proxy.Create<IContact>(contact), newPassword);
		}

		public bool ContactExists(Contact contact)
		{
			// Existence is judged only by the handler's lookup returning a non-null result.
			return contactHandler.Get(proxy.Create<IContact>(contact)) != null;
		}

		/// <summary>
		/// Notifies OTP.Web that someone's availability has changed
		/// </summary>
		/// <param name="employeeID"></param>
		public void NotifyAvailabilityChanged(int employeeID)
		{
			// While disconnected the signal is dropped, not queued.
			if (Network.Connected)
			{
				// Only clients in the "cytelor" scope receive this refresh signal.
				Network.GeneralRoom.Post((short)OTPNetMessageType.Refresh, JsonConvert.SerializeObject(new { cmd = "signal", type = "onAvailabilityChange", args = new { employee_id = employeeID } }), new Scope().Target("cytelor"));
			}
		}

		/// <summary>
		/// Notifies OTP.Web that a schedule has changed
		/// </summary>
		/// <param name="sched_id"></param>
		public void NotifyScheduleChange(int sched_id, bool is_deleted)
		{
			if (Network.Connected)
			{
				// For example, schedule 42 being deleted posts
				// {"cmd":"signal","type":"onScheduleChange","args":{"sched_id":42,"is_deleted":true}}
				// to clients in the cytelor scope.
				Network.GeneralRoom.Post((short)OTPNetMessageType.Refresh, JsonConvert.SerializeObject(new { cmd = "signal", type = "onScheduleChange", args = new { sched_id = sched_id, is_deleted = is_deleted } }), new Scope().Target("cytelor"));
			}
		}
		
		/// <summary>
		/// Adds a schedule to the portal.
		/// </summary>
		/// <param name="schedule">The schedule to synchronizes.</param>
		public void CreateScheduleRequest(Schedule schedule)
		{
			scheduleHandler.CreateRequest(proxy.Create<ISchedule>(schedule));
		}

		/// <summary>
		/// Deletes a schedule on the portal (sets inactive).
		/// </summary>
		/// <param name="schedule">The schedule to delete.</param>
		public void DeleteScheduleRequest(Schedule schedule)
		{
			scheduleHandler.DeleteRequest(proxy.Create<ISchedule>(schedule));
		}

		/// <summary>
		/// Compares the local schedule to the remote schedule and tries to resolve any conflicts.
		/// </summary>
		/// <param name="schedule">The schedule to confirm.</param>
		public void ConfirmScheduleRequest(Schedule schedule)
		{
			scheduleHandler.ConfirmRequest(proxy.Create<ISchedule>(schedule));
		}

		/// <summary>
		/// Posts a new message onto the portal
		/// </summary>
		/// <param name="file">"file message was sent from."</param>
		/// <param name="message">"text of the message."</param>
		public int PostMessage(PortalFile file, string message)
		{
			// The PortalFile goes straight to the handler with no proxy, since it is already a
			// portal-side type.
			return messageHandler.Post(file, message);
		}

		/// <summary>
		/// Gets all portal messages associated with a particular file.
		/// </summary>
		/// <param name="file">"file messages were sent from."</param>
		public List<PortalMessage> GetMessages(PortalFile file)
		{
			return messageHandler.Get(file)
				.Select(x => mapper.Map<PortalMessage>(x))
				.ToList()
			;
		}

		/// <summary>
		/// Upload invoice to portal
		/// </summary>
		/// <param name="invoice">Invoice to upload to portal</param>
		/// <param name="pdf">Function that will get a stream for pdf, so cleanup can be done easily w/ using.</param>
		public int UploadInvoice(Invoice invoice, Func<Stream> pdf)
		{
			// The PDF is supplied as a factory, so the handler decides when the stream is opened.
			return invoiceHandler.Upload(proxy.Create<IInvoice>(invoice), pdf);
		}

		public void UpdateInvoice(Invoice invoice, Func<Stream> pdf)
		{
			invoiceHandler.Update(proxy.Create<IInvoice>(invoice), pdf);
		}

		public void DeleteInvoice(int portalInvoiceID)
		{
			invoiceHandler.Delete(portalInvoiceID);
		}

		public delegate void ProgressCallback(int count, int index);

		public void UploadPayment(Payment payment, string Source, Func<IInvoice, Func<Stream>> InvoiceCreationFunction, ProgressCallback cb = null)
		{
			// Loads the invoice applications linked to this payment by its local payment ID.
			PaymentInvoiceManager invoicesForPayment = new PaymentInvoiceManager(payment.PaymentID);

			int i = 0;
			foreach (PaymentInvoice invoice in invoicesForPayment)
			{
				// Progress is reported before each invoice with a 1-based index, so three invoices
				// give (3,1), (3,2), (3,3).
				if (cb != null) cb(invoicesForPayment.Count, ++i);
				// A positive PortalID means the application already exists on the portal and is
				// updated. Otherwise it is created, and the returned ID is stored on the local
				// invoice.
				if (invoice.PortalID > 0) paymentHandler.Update(proxy.Create<IPaymentInvoice>(invoice), payment.ContactID, payment.CheckCreditCardNumber, Source, InvoiceCreationFunction);
				else invoice.PortalID = paymentHandler.Create(proxy.Create<IPaymentInvoice>(invoice), payment.ContactID, payment.CheckCreditCardNumber, Source, InvoiceCreationFunction);
			}
			// Save runs only after every invoice has gone through. If any handler call throws,
			// none of the new portal IDs from this run are saved.
			invoicesForPayment.Save();
		}

		public void DeletePaymentApplications(int PaymentPortalID)
		{
			paymentHandler.Delete(PaymentPortalID);
		}

		public List<PortalPaymentUtility.PortalPayment> GetContactPayments(Contact CurrentContact)
		{
			return paymentHandler.GetContactPayments(proxy.Create<IContact>(CurrentContact))
				.Select(x => mapper.Map<PortalPaymentUtility.PortalPayment>(x))
				.ToList()
			;
		}

		public List<PortalPaymentUtility.PortalPayment> GetAllNewPayments()
		{
			return paymentHandler.GetAllNewPayments()
				.Select(x => mapper.Map<PortalPaymentUtility.PortalPayment>(x))
				.ToList()
			;
		}

		public List<PortalPaymentUtility.PortalPayment> GetPortalPaymentConflicts(List<int> portalIDs)
		{
			// Returns portal payments for the given portal IDs as reported by the handler, each
			// mapped to the local payment type.
			return paymentHandler.GetPortalPaymentConflicts(portalIDs)
				.Select(x => mapper.Map<PortalPaymentUtility.PortalPayment>(x))
				.ToList()
			;
		}

		public string PreviewQuestionnaire(int questionnaireID)
		{
			return questionnaireHandler.GetPreviewURL(questionnaireID);
		}

		public List<RemoteQuestionnaireRecipientCreationResult> SendRemoteQuestionnaire(int questionnaireID, List<RemoteQuestionnaireRecipientInformation> contactInfo)
		{
			return questionnaireHandler.SendRemoteQuestionnaireRequest(questionnaireID, contactInfo);
		}
	
		#region APX
		/// <summary>
		/// Saves APX Account Information to Portal (merchant profile id and merchant id).
		/// </summary>
		public void UploadAPXAccountInfo(string merchantProfileID, string merchantID)
		{
			apxHandler.UploadAPXAccountInfo(merchantProfileID, merchantID);

		}
		/// <summary>
		/// Returns payment method id of portal entry.
		/// </summary>
		/// <param name="apxPaymentMethod"></param>
		public int AddAPXPaymentMethod(APXPaymentInfo apxPaymentMethod)
		{
			// UpdateOrAddContact also calls this, and it records the returned ID against the
			// contact's payment method.
			return apxHandler.CreateAPXPaymentMethod(apxPaymentMethod);
		}


		public void DeleteAPXPaymentMethod(string apxPaymentMethodID)
		{
			apxHandler.DeleteAPXPaymentMethod(apxPaymentMethodID, false);
		}

		public void ToggleAPXPortal(bool apxEnabled)
		{
			apxHandler.ToggleAPXPortal(apxEnabled);
		}

		#endregion
	}
}
