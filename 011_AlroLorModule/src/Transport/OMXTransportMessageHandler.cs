/*
 * Receives transport messages about employees' Exchange connections and folder sync, picks a
 * handler by comparing the message label, and runs that handler on a background task, so the
 * caller gets true or false at once. Status and folder requests read or fill an employee's entry
 * in the exchangeServices collection held by the Exchange service management object, then enqueue
 * a reply addressed to OutlookTime that carries the requester's RespondBackTo. Folder requests
 * first test the Exchange connection and save the employee record, and they list folders only when
 * that test succeeds. Toggle and stop requests send no reply; they start or stop jobs through the
 * job scheduler, and the stop request also resets the employee's stored Exchange entry.
 */
using Common.Logging;
using LinqLayer;
using static LinqLayer.Utility;
using Microsoft.Exchange.WebServices.Data;
using AlneBex.Client.Transport;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.OMX.Helper_Classes;
using AlneBex.ServiceModel.Transport.OMX.ToClient;
using AlneBex.ServiceModel.Transport.OMX.ToService;
using AlroLor.Module.Exchange_Web_Service;
using AlroLor.Module.Jobs;
using AlroLor.Module.Models;
using AlroLor.Module.Services;
using System.Collections.Generic;
using System.Threading.Tasks;
using static AlroLor.Module.OMXUtility;

namespace AlroLor.Module.Transport
{
   /// <summary>
   /// Keeps no per-employee state of its own: all connection state lives in the injected management
   /// object's exchangeServices collection, keyed by employee ID, and any other code holding that
   /// same object sees the changes made here.
   /// </summary>
   public class OMXTransportMessageHandler : ITransportMessageHandler
   {
      /// <summary>
      /// Every trace below starts with the same bracketed handler prefix.
      /// </summary>
      private readonly ILog _logger;
      /// <summary>
      /// Supplies the exchangeServices collection and the calls for credentials, token cache,
      /// service creation, connection tests, folder lookup and the DMS check.
      /// </summary>
      private readonly IExchangeServiceManagement _exchangeServiceManagement;
      /// <summary>
      /// Starts and stops sync jobs per employee, one pair of calls for each folder kind, plus a
      /// call that stops all of an employee's jobs.
      /// </summary>
      private readonly IExchangeJobScheduler _exchangeJobScheduler;
      /// <summary>
      /// Loads an employee by predicate and saves the record back after each connection test or
      /// service creation.
      /// </summary>
      private readonly IEmployeeService _employeeService;

      public OMXTransportMessageHandler(ILoggerFactoryAdapter loggerFactory, IExchangeServiceManagement exchangeServiceManagement, IExchangeJobScheduler exchangeJobScheduler,
         IEmployeeService employeeService)
      {
         // GetType() gives the runtime type, so a subclass would log under its own name rather
         // than this class's name.
         _logger = loggerFactory.GetLogger(GetType());
         _exchangeServiceManagement = exchangeServiceManagement;
         _exchangeJobScheduler = exchangeJobScheduler;
         _employeeService = employeeService;
      }

      /// <summary>
      /// Returns true as soon as the label matches and the handler task is queued, before that work
      /// has run, so a true result does not mean the reply was sent. Exceptions thrown inside those
      /// tasks do not reach this method or its caller. Only the first matching branch runs, and
      /// each branch hands on the same queue it was given.
      /// </summary>
      public bool Handle(TransportMessage message, ITransportQueue transportQueue)
      {          
         _logger.Trace("[OMX Transport Message Handler] Checking if recieved message needs to be handled by OMX.");
         // This label is matched against the message type's name, so renaming that type changes
         // the label that is accepted.
         if (message.MessageLabel == typeof(GetEmployeesStatusConnectionToExchangeMessage).Name)
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Getting auth status to Exchange for the requested employees.");
            // The as-cast gives null when the runtime type is not this generic form, so the label
            // and the generic type the sender used must agree.
            Task.Run(() => HandleGetExchangeConnectionStatusForAllEmployeesMessage(message as TransportMessage<GetEmployeesStatusConnectionToExchangeMessage>, transportQueue));
            return true;
         }
         else if (message.MessageLabel == typeof(TestEmployeeConnectionToExchangeMessage).Name)
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Testing connection to Exchange for requested employee.");
            Task.Run(() => HandleGetExchangeConnectionStatusForSpecificEmployeeMessage(message as TransportMessage<TestEmployeeConnectionToExchangeMessage>, transportQueue));
            return true;
         }
         else if (message.MessageLabel == typeof(GetSpecficEmployeeStatusConnectionToExchangeForHomeLoadMessage).Name)
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Getting auth status to Exchange for requested employee.");
            Task.Run(() => HandleGetExchangeConnectionStatusForSpecificEmployeeMessageOnHomeLoad(message as TransportMessage<GetSpecficEmployeeStatusConnectionToExchangeForHomeLoadMessage>, transportQueue));
            return true;
         }
         else if (message.MessageLabel == "GetAllContactFolders")
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Getting all contact folders.");
            Task.Run(() => HandleGetAllContactFoldersMessage(message as TransportMessage<GetAllContactFoldersMessage>, transportQueue));
            return true;
         }
         else if (message.MessageLabel == "GetAllCalendarFolders")
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Getting all calendar folders.");
            Task.Run(() => HandleGetAllCalendarFoldersMessage(message as TransportMessage<GetAllCalendarFoldersMessage>, transportQueue));
            return true;
         }
         else if (message.MessageLabel == "GetAllMailFolders")
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Getting all mail folders.");
            Task.Run(() => HandleGetAllMailFoldersMessage(message as TransportMessage<GetAllMailFoldersMessage>, transportQueue));
            return true;
         }
         else if (message.MessageLabel == "GetAllTaskFolders")
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Getting all task folders.");
            Task.Run(() => HandleGetAllTaskFoldersMessage(message as TransportMessage<GetAllTaskFoldersMessage>, transportQueue));
            return true;
         }
         else if (message.MessageLabel == typeof(ToggleContactSyncMessage).Name)
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Toggling contact sync status.");
            // No queue is passed: toggle and stop handlers only drive the job scheduler and never
            // reply.
            Task.Run(() => HandleToggleContactSyncMessage(message as TransportMessage<ToggleContactSyncMessage>));
            return true;
         }
         else if (message.MessageLabel == typeof(ToggleCalendarSyncMessage).Name)
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Toggling calendar sync status.");
            Task.Run(() => HandleToggleCalendarSyncMessage(message as TransportMessage<ToggleCalendarSyncMessage>));
            return true;
         }
         else if (message.MessageLabel == typeof(ToggleMailSyncMessage).Name)
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Toggling mail sync status.");
            Task.Run(() => HandleToggleMailSyncMessage(message as TransportMessage<ToggleMailSyncMessage>));
            return true;
         }
         else if (message.MessageLabel == typeof(ToggleTaskSyncMessage).Name)
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Toggling task sync status.");
            Task.Run(() => HandleToggleTaskSyncMessage(message as TransportMessage<ToggleTaskSyncMessage>));
            return true;
         }
         else if (message.MessageLabel == typeof(StopAllJobsForCertainEmployeeMessage).Name)
         {
            _logger.Trace("[OMX Transport Message Handler] Message is for OMX. Stopping all jobs for requested employee.");
            Task.Run(() => HandleStopAllJobsForCertainEmployeeMessage(message as TransportMessage<StopAllJobsForCertainEmployeeMessage>));
            return true;
         }

         // Reached only when no label matched; false tells the caller this handler did not take
         // the message.
         _logger.Trace("[OMX Transport Message Handler] Message not for OMX.");
         return false;
      }

      /// <summary>
      /// Answers with the stored authentication status for each requested ID, without trying to
      /// connect to Exchange. IDs that have no entry yet get a fresh EmployeeExchangeInformation,
      /// so the reply holds that object's initial status.
      /// </summary>
      public void HandleGetExchangeConnectionStatusForAllEmployeesMessage(TransportMessage<GetEmployeesStatusConnectionToExchangeMessage> getEmployeesStatusConnectionToExchangeMessage, ITransportQueue transportQueue)
      {
         List<EmployeeAuthenticationStatusToExchange> employeesStatusConnection = new List<EmployeeAuthenticationStatusToExchange>();

         //Get each employee id from the list, get exchange authentication status of each employee
         foreach (int employeeID in getEmployeesStatusConnectionToExchangeMessage.Message.EmployeeIDs)
         {
            // One reply row is built per ID in the request, in request order.
            _logger.Trace(string.Format("[OMX Transport Message Handler] Getting auth status to Exchange for employee with ID = {0}.", employeeID));
            //Checking to see if employee is in authentication list
            if (!_exchangeServiceManagement.exchangeServices.ContainsKey(employeeID))
            {
               // Adding an entry first means the indexer on the next line finds the key. Example:
               // IDs [5, 9, 5] where only 9 is known adds an entry for 5 on the first pass, reads
               // it again on the third pass, and yields three rows.
               _exchangeServiceManagement.exchangeServices.AddToCollection(employeeID, new EmployeeExchangeInformation());
            }
            // The status enum is cast to int because the reply carries it as a number.
            employeesStatusConnection.Add(new EmployeeAuthenticationStatusToExchange(employeeID, (int)_exchangeServiceManagement.exchangeServices[employeeID].EmployeeExchangeAuthenticationStatus));
         }

         _logger.Trace(string.Format("[OMX Transport Message Handler] Sending auth status back to OT for requested employees."));

         // RespondBackTo is copied from the request so the reply goes back to whoever asked.
         transportQueue.EnqueueMessage(new TransportMessage<ReturnEmployeesStatusConnectionToExchangeMessage>
         {
            To = TransportClientType.OutlookTime,
            RespondBackTo = getEmployeesStatusConnectionToExchangeMessage.RespondBackTo,
            Message = new ReturnEmployeesStatusConnectionToExchangeMessage
            {
               EmployeesAuthenticationStatusToExchange = employeesStatusConnection
            }
         });
      }

      /// <summary>
      /// Unlike the home-load handler, this one really connects. It makes sure an entry exists,
      /// loads the employee, loads the token cache for that employee's company, assembles
      /// credentials, creates the Exchange service, saves the employee, and returns the status that
      /// the creation call produced.
      /// </summary>
      public void HandleGetExchangeConnectionStatusForSpecificEmployeeMessage(TransportMessage<TestEmployeeConnectionToExchangeMessage> testSpecificEmployeeConnectionToExchangeMessage, ITransportQueue transportQueue)
      {
         int employeeID = testSpecificEmployeeConnectionToExchangeMessage.Message.ExchangeEmployeeID;
         var authenticationStatus = OMXAuthenticationStatus.ExchangeAuthenticationFailure;

         //Get the employee id from the list, test exchange connection with that employee
         _logger.Trace(string.Format("[OMX Transport Message Handler] Testing Exchange connection for employee with ID = {0}.", employeeID));
         //Checking to see if employee is in authentication list
         if (!_exchangeServiceManagement.exchangeServices.ContainsKey(employeeID))
         {
            // Adds an empty entry for first-time employees before the service is created for them.
            _exchangeServiceManagement.exchangeServices.AddToCollection(employeeID, new EmployeeExchangeInformation());
         }

         // The employee's CompanyID is used on the next call to pick the token cache, so the cache
         // is loaded before credentials are assembled or the service is built.
         var employee = _employeeService.GetEmployee(x => x.EmployeeID == employeeID);
         //Get or create token cache for company
         _exchangeServiceManagement.LoadExchangeTokenCache(x => x.CompanyID == employee.CompanyID);
         //Make Exchange service with new exchange credentials
         var employeeEWSLoginCredentials = _exchangeServiceManagement.AssembleEmployeeLoginCredentials(employee);
         // The status sent back comes from this creation call, not from the value already stored
         // in the collection.
         authenticationStatus = _exchangeServiceManagement.CreateExchangeServiceForEmployee(employee, employeeEWSLoginCredentials);
         // The employee object was passed to the calls above, and saving it here keeps any changes
         // they made to it.
         _employeeService.UpdateEmployee(employee);

         _logger.Trace(string.Format("[OMX Transport Message Handler] Sending auth status back to OT."));

         // A single status row is wrapped in the reply, using the same int cast as the
         // all-employees reply.
         EmployeeAuthenticationStatusToExchange employeeAuthenticationStatusConnection = new EmployeeAuthenticationStatusToExchange(employeeID, (int)authenticationStatus);

         transportQueue.EnqueueMessage(new TransportMessage<ReturnTestEmployeeConnectionToExchangeMessage>
         {
            To = TransportClientType.OutlookTime,
            RespondBackTo = testSpecificEmployeeConnectionToExchangeMessage.RespondBackTo,
            Message = new ReturnTestEmployeeConnectionToExchangeMessage
            {
               EmployeeAuthenticationStatusToExchange = employeeAuthenticationStatusConnection
            }
         });
      }

      /// <summary>
      /// Read-only status query for one employee: it adds an empty entry when the ID is unknown and
      /// reports the stored status, without testing or creating a connection.
      /// </summary>
      public void HandleGetExchangeConnectionStatusForSpecificEmployeeMessageOnHomeLoad(TransportMessage<GetSpecficEmployeeStatusConnectionToExchangeForHomeLoadMessage> getSpecificEmployeeStatusConnectionToExchangeMessage, ITransportQueue transportQueue)
      {
         int employeeID = getSpecificEmployeeStatusConnectionToExchangeMessage.Message.EmployeeID;

         _logger.Trace(string.Format("[OMX Transport Message Handler] Getting auth status to Exchange for employee with ID = {0}.", employeeID));
         //Checking to see if employee is in authentication list
         if (!_exchangeServiceManagement.exchangeServices.ContainsKey(employeeID))
         {
            // Needed so the indexer on the next statement finds the key for an employee not seen
            // before.
            _exchangeServiceManagement.exchangeServices.AddToCollection(employeeID, new EmployeeExchangeInformation());
         }

         // After a stop-all request this field holds NoExchangeConnection, so a home-load query
         // for that employee reports that value until the connection is created again.
         EmployeeAuthenticationStatusToExchange employeeAuthenticationStatusConnection = new EmployeeAuthenticationStatusToExchange(employeeID, (int)_exchangeServiceManagement.exchangeServices[employeeID].EmployeeExchangeAuthenticationStatus);

         _logger.Trace(string.Format("[OMX Transport Message Handler] Sending auth status back to OT."));
         transportQueue.EnqueueMessage(new TransportMessage<ReturnSpecificEmployeeStatusConnectionMessageForHomeLoad>
         {
            To = TransportClientType.OutlookTime,
            RespondBackTo = getSpecificEmployeeStatusConnectionToExchangeMessage.RespondBackTo,
            Message = new ReturnSpecificEmployeeStatusConnectionMessageForHomeLoad
            {
               EmployeeAuthenticationStatusToExchange = employeeAuthenticationStatusConnection
            }
         });
      }

      /// <summary>
      /// Tests the connection, saves the employee, and on success lists the contact folders as EWS
      /// paths; the reply always carries the dictionary, even if empty, along with a status.
      /// </summary>
      public void HandleGetAllContactFoldersMessage(TransportMessage<GetAllContactFoldersMessage> getAllContactFoldersMessage, ITransportQueue transportQueue)
      {
         int employeeID = getAllContactFoldersMessage.Message.EmployeeID;
         // Starts empty so that a failed connection test leaves nothing to send and the
         // empty-count check below applies.
         Dictionary<string, string> EWSContactFolderPaths = new Dictionary<string, string>();

         //Find employee information based on ID, create new employee exchange service
         var employee = _employeeService.GetEmployee(x => x.EmployeeID == employeeID);
         // Credentials are assembled before the test because the test call takes them together
         // with the employee.
         var employeeEWSLoginCredentials = _exchangeServiceManagement.AssembleEmployeeLoginCredentials(employee);

         _logger.Trace(string.Format("[OMX Transport Message Handler] Testing Exchange connection for employee with ID = {0}.", employeeID));
         // The test result decides whether folders are fetched at all.
         var authenticationStatus = _exchangeServiceManagement.TestEmployeeConnectionToExchange(employee, employeeEWSLoginCredentials);
         // The employee is saved whether or not the test succeeded.
         _employeeService.UpdateEmployee(employee);

         // Only exact success lets folders be read; any other status skips straight to the
         // empty-result check.
         if (authenticationStatus == OMXAuthenticationStatus.ExchangeAuthenticationSuccess)
         {
            _logger.Trace(string.Format("[OMX Transport Message Handler] Getting all contact folders for employee."));
            // This method adds no entry itself, so this lookup depends on the connection test
            // having left an entry with a service for employeeID.
            ExchangeService employeeExchangeService = _exchangeServiceManagement.exchangeServices[employeeID].EmployeeExchangeService;
            // Folder type Contacts limits the lookup to contact folders; the calendar, mail and
            // task handlers pass their own type here.
            List<Folder> contactFolders = _exchangeServiceManagement.GetAllDesiredFolders(employeeExchangeService, OMXUtility.FolderType.Contacts);

            // The folder list becomes a string-to-string dictionary of EWS paths, which is the
            // form the reply carries.
            EWSContactFolderPaths = OMXUtility.GenerateEWSPaths(contactFolders);
         }

         // An empty result overrides any earlier status. Example: if the test returned an
         // authentication failure, no folders were read, the count is 0, and the reply reports
         // FolderRetrievalFailure rather than the original failure. A successful test that finds
         // no folders is reported the same way.
         if (EWSContactFolderPaths.Count == 0)
         {
            _logger.Trace(string.Format("[OMX Transport Message Handler] No contact folders found. Changing auth status to authentication failure."));
            authenticationStatus = OMXAuthenticationStatus.FolderRetrievalFailure;
         }

         _logger.Trace(string.Format("[OMX Transport Message Handler] Sending back all contact folders for the employee if any."));

         // The folder dictionary and the final status, cast to int, travel together to
         // OutlookTime.
         transportQueue.EnqueueMessage(new TransportMessage<ReturnAllContactFoldersMessage>
         {
            To = TransportClientType.OutlookTime,
            RespondBackTo = getAllContactFoldersMessage.RespondBackTo,
            Message = new ReturnAllContactFoldersMessage
            {
               ContactFolders = EWSContactFolderPaths,
               AuthenticationStatus = (int)authenticationStatus
            }
         });
      }

      /// <summary>
      /// The flag picks the job call: true starts a new contact sync job for the employee, false
      /// stops it. No reply is sent.
      /// </summary>
      public void HandleToggleContactSyncMessage(TransportMessage<ToggleContactSyncMessage> toggleContactSyncMessage)
      {
         int employeeID = toggleContactSyncMessage.Message.EmployeeID;

         _logger.Trace(string.Format("[OMX Transport Message Handler] Toggling contact sync status for employee with ID = {0}.", employeeID));
         if (toggleContactSyncMessage.Message.ContactSyncEnabled)
         {
            _exchangeJobScheduler.StartNewContactSyncJob(employeeID);
         }
         else
         {
            _exchangeJobScheduler.StopContactSyncJob(employeeID);
         }
      }

      /// <summary>
      /// Same steps as the contact folder handler, with the Calendar folder type: test, save, list
      /// folders on success, and report FolderRetrievalFailure when the dictionary is empty.
      /// </summary>
      public void HandleGetAllCalendarFoldersMessage(TransportMessage<GetAllCalendarFoldersMessage> getAllCalendarFoldersMessage, ITransportQueue transportQueue)
      {
         int employeeID = getAllCalendarFoldersMessage.Message.EmployeeID;
         Dictionary<string, string> EWSCalendarFolderPaths = new Dictionary<string, string>();

         //Find employee information based on ID, create new employee exchange service
         var employee = _employeeService.GetEmployee(x => x.EmployeeID == employeeID);
         var employeeEWSLoginCredentials = _exchangeServiceManagement.AssembleEmployeeLoginCredentials(employee);
         // Declared without a value; the connection test assigns it before it is read.
         OMXAuthenticationStatus authenticationStatus;

         _logger.Trace(string.Format("[OMX Transport Message Handler] Testing Exchange connection for employee with ID = {0}.", employeeID));
         authenticationStatus = _exchangeServiceManagement.TestEmployeeConnectionToExchange(employee, employeeEWSLoginCredentials);
         _employeeService.UpdateEmployee(employee);

         if (authenticationStatus == OMXAuthenticationStatus.ExchangeAuthenticationSuccess)
         {
            _logger.Trace(string.Format("[OMX Transport Message Handler] Getting all calendar folders for employee."));
            ExchangeService employeeExchangeService = _exchangeServiceManagement.exchangeServices[employeeID].EmployeeExchangeService;
            // Calendar limits the lookup to calendar folders for the service stored under this
            // employee.
            List<Folder> calendarFolders = _exchangeServiceManagement.GetAllDesiredFolders(employeeExchangeService, OMXUtility.FolderType.Calendar);

            EWSCalendarFolderPaths = OMXUtility.GenerateEWSPaths(calendarFolders);
         }

         // As with contacts, zero paths replaces whatever status the test gave with
         // FolderRetrievalFailure.
         if (EWSCalendarFolderPaths.Count == 0)
         {
            _logger.Trace(string.Format("[OMX Transport Message Handler] No calendar folders found. Changing auth status to authentication failure."));
            authenticationStatus = OMXAuthenticationStatus.FolderRetrievalFailure;
         }

         _logger.Trace(string.Format("[OMX Transport Message Handler] Sending back all calendar folders for the employee if any."));
         transportQueue.EnqueueMessage(new TransportMessage<ReturnAllCalendarFoldersMessage>
         {
            To = TransportClientType.OutlookTime,
            RespondBackTo = getAllCalendarFoldersMessage.RespondBackTo,
            Message = new ReturnAllCalendarFoldersMessage
            {
               CalendarFolders = EWSCalendarFolderPaths,
               AuthenticationStatus = (int)authenticationStatus
            }
         });
      }

      /// <summary>
      /// True starts a new calendar sync job, false stops the existing one; nothing is enqueued in
      /// reply.
      /// </summary>
      public void HandleToggleCalendarSyncMessage(TransportMessage<ToggleCalendarSyncMessage> toggleCalendarSyncMessage)
      {
         int employeeID = toggleCalendarSyncMessage.Message.EmployeeID;

         _logger.Trace(string.Format("[OMX Transport Message Handler] Toggling calendar sync status for employee with ID = {0}.", employeeID));
         if (toggleCalendarSyncMessage.Message.CalendarSyncEnabled)
         {
            _exchangeJobScheduler.StartNewCalendarSyncJob(employeeID);
         }
         else
         {
            _exchangeJobScheduler.StopCalendarSyncJob(employeeID);
         }
      }

      /// <summary>
      /// Same steps as the other folder handlers for mail folders, plus a DMS access check whose
      /// result and error text go into the reply alongside the folders.
      /// </summary>
      public void HandleGetAllMailFoldersMessage(TransportMessage<GetAllMailFoldersMessage> getAllMailFoldersMessage, ITransportQueue transportQueue)
      {
         int employeeID = getAllMailFoldersMessage.Message.EmployeeID;
         Dictionary<string, string> EWSMailFolderPaths = new Dictionary<string, string>();

         //Find employee information based on ID, create new employee exchange service
         var employee = _employeeService.GetEmployee(x => x.EmployeeID == employeeID);
         var employeeEWSLoginCredentials = _exchangeServiceManagement.AssembleEmployeeLoginCredentials(employee);
         // Assigned by the connection test below before any read.
         OMXAuthenticationStatus authenticationStatus;

         _logger.Trace(string.Format("[OMX Transport Message Handler] Testing Exchange connection for employee with ID = {0}.", employeeID));
         authenticationStatus = _exchangeServiceManagement.TestEmployeeConnectionToExchange(employee, employeeEWSLoginCredentials);
         _employeeService.UpdateEmployee(employee);

         if (authenticationStatus == OMXAuthenticationStatus.ExchangeAuthenticationSuccess)
         {
            _logger.Trace(string.Format("[OMX Transport Message Handler] Getting all mail folders for employee."));
            ExchangeService employeeExchangeService = _exchangeServiceManagement.exchangeServices[employeeID].EmployeeExchangeService;
            // Mail limits the lookup to mail folders.
            List<Folder> mailFolders = _exchangeServiceManagement.GetAllDesiredFolders(employeeExchangeService, OMXUtility.FolderType.Mail);

            EWSMailFolderPaths = OMXUtility.GenerateEWSPaths(mailFolders);
         }

         // Starts empty and is passed by ref, so the reply carries whatever text the DMS check
         // leaves in it, or an empty string if it sets none.
         var errorMessage = string.Empty;
         // Runs whether or not the connection test succeeded, so DMS access is reported even when
         // no folders were read.
         var canAccessDMS = _exchangeServiceManagement.IsDMSAccessible(employee, ref errorMessage);

         // The empty-folder override changes only the authentication status; the DMS flag and
         // error text are sent unchanged.
         if (EWSMailFolderPaths.Count == 0)
         {
            _logger.Trace(string.Format("[OMX Transport Message Handler] No mail folders found. Changing auth status to authentication failure."));
            authenticationStatus = OMXAuthenticationStatus.FolderRetrievalFailure;
         }

         _logger.Trace(string.Format("[OMX Transport Message Handler] Sending back all mail folders for the employee if any."));
         // This reply carries two more fields than the other folder replies: the DMS flag and its
         // error text.
         transportQueue.EnqueueMessage(new TransportMessage<ReturnAllMailFoldersMessage>
         {
            To = TransportClientType.OutlookTime,
            RespondBackTo = getAllMailFoldersMessage.RespondBackTo,
            Message = new ReturnAllMailFoldersMessage
            {
               MailFolders = EWSMailFolderPaths,
               AuthenticationStatus = (int)authenticationStatus,
               CanAccessDMS = canAccessDMS,
               ErrorMessage = errorMessage
            }
         });
      }

      /// <summary>
      /// True starts a new mail sync job, false stops it; there is no reply.
      /// </summary>
      public void HandleToggleMailSyncMessage(TransportMessage<ToggleMailSyncMessage> toggleMailSyncMessage)
      {
         int employeeID = toggleMailSyncMessage.Message.EmployeeID;

         _logger.Trace(string.Format("[OMX Transport Message Handler] Toggling mail sync status for employee with ID = {0}.", employeeID));
         if (toggleMailSyncMessage.Message.MailSyncEnabled)
         {
            _exchangeJobScheduler.StartNewMailSyncJob(employeeID);
         }
         else
         {
            _exchangeJobScheduler.StopMailSyncJob(employeeID);
         }
      }

      /// <summary>
      /// Same steps as the other folder handlers with the Tasks folder type, including the
      /// FolderRetrievalFailure override when no paths come back.
      /// </summary>
      public void HandleGetAllTaskFoldersMessage(TransportMessage<GetAllTaskFoldersMessage> getAllTaskFoldersMessage, ITransportQueue transportQueue)
      {
         int employeeID = getAllTaskFoldersMessage.Message.EmployeeID;
         Dictionary<string, string> EWSTaskFolderPaths = new Dictionary<string, string>();

         //Find employee information based on ID, create new employee exchange service
         var employee = _employeeService.GetEmployee(x => x.EmployeeID == employeeID);
         var employeeEWSLoginCredentials = _exchangeServiceManagement.AssembleEmployeeLoginCredentials(employee);
         // Assigned by the connection test on the line below before it is read.
         OMXAuthenticationStatus authenticationStatus;

         _logger.Trace(string.Format("[OMX Transport Message Handler] Testing Exchange connection for employee with ID = {0}.", employeeID));
         authenticationStatus = _exchangeServiceManagement.TestEmployeeConnectionToExchange(employee, employeeEWSLoginCredentials);
         _employeeService.UpdateEmployee(employee);

         if (authenticationStatus == OMXAuthenticationStatus.ExchangeAuthenticationSuccess)
         {
            _logger.Trace(string.Format("[OMX Transport Message Handler] Getting all task folders for employee."));
            ExchangeService employeeExchangeService = _exchangeServiceManagement.exchangeServices[employeeID].EmployeeExchangeService;
            // Tasks limits the lookup to task folders for this employee's stored service.
            List<Folder> taskFolders = _exchangeServiceManagement.GetAllDesiredFolders(employeeExchangeService, OMXUtility.FolderType.Tasks);

            EWSTaskFolderPaths = OMXUtility.GenerateEWSPaths(taskFolders);
         }

         // Zero task paths turns any earlier status into FolderRetrievalFailure.
         if (EWSTaskFolderPaths.Count == 0)
         {
            _logger.Trace(string.Format("[OMX Transport Message Handler] No task folders found. Changing auth status to authentication failure."));
            authenticationStatus = OMXAuthenticationStatus.FolderRetrievalFailure;
         }

         _logger.Trace(string.Format("[OMX Transport Message Handler] Sending back all task folders for the employee if any."));
         transportQueue.EnqueueMessage(new TransportMessage<ReturnAllTaskFoldersMessage>
         {
            To = TransportClientType.OutlookTime,
            RespondBackTo = getAllTaskFoldersMessage.RespondBackTo,
            Message = new ReturnAllTaskFoldersMessage
            {
               TaskFolders = EWSTaskFolderPaths,
               AuthenticationStatus = (int)authenticationStatus
            }
         });
      }

      /// <summary>
      /// True starts a new task sync job, false stops it; no message is enqueued.
      /// </summary>
      public void HandleToggleTaskSyncMessage(TransportMessage<ToggleTaskSyncMessage> toggleTaskSyncMessage)
      {
         int employeeID = toggleTaskSyncMessage.Message.EmployeeID;

         _logger.Trace(string.Format("[OMX Transport Message Handler] Toggling task sync status for employee with ID = {0}.", employeeID));
         if (toggleTaskSyncMessage.Message.TaskSyncEnabled)
         {
            _exchangeJobScheduler.StartNewTaskSyncJob(employeeID);
         }
         else
         {
            _exchangeJobScheduler.StopTaskSyncJob(employeeID);
         }
      }
      /// <summary>
      /// Stops every job for the employee, then replaces the stored Exchange entry with a reset
      /// one. No reply is sent.
      /// </summary>
      public void HandleStopAllJobsForCertainEmployeeMessage(TransportMessage<StopAllJobsForCertainEmployeeMessage> stopAllJobsForCertainEmployeeMessage)
      {
         int employeeID = stopAllJobsForCertainEmployeeMessage.Message.EmployeeID;

         _logger.Trace(string.Format("[OMX Transport Message Handler] Stopping all jobs for employee with ID = {0}.", employeeID));
         // Jobs are stopped before the entry is reset.
         _exchangeJobScheduler.StopAllJobs(employeeID);

         // The reset entry sets status NoExchangeConnection, no service, version Exchange2007_SP1,
         // an empty server URL and no stored exception. A later folder request then has to go
         // through the connection test again.
         _exchangeServiceManagement.exchangeServices[employeeID] = new EmployeeExchangeInformation
         {
            EmployeeExchangeAuthenticationStatus = OMXAuthenticationStatus.NoExchangeConnection,
            EmployeeExchangeService = null,
            EmployeeExchangeVersion = ExchangeVersion.Exchange2007_SP1,
            EmployeeExchangeServerURL = string.Empty,
            EmployeeExcahngeException = null,
         };
      }
   }
}
