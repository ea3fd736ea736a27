using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using Common.Logging;
using Microsoft.Exchange.WebServices.Data;
using AlneBex.Client.Transport;
using AlneBex.Jobs;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.OMX.ToClient;
using LinqLayer;
using AlroLor.Module.Models;
using AlroLor.Module.Services;

namespace AlroLor.Module.Jobs
{
    /// <summary>
    /// Files the mail of the employee's chosen inbox and sent folders as documents of the contacts
    /// it was from (inbox) or to (sent), matched by e-mail address; mail from no known contact goes
    /// to the "(Unspecified)" contact when the settings say so, blacklisted contacts get none. Only
    /// mail received since the later of the sync-from date and the last sync is taken, unread mail
    /// only when chosen; imported mail can be moved to Deleted Items.
    /// </summary>
    public class MailSyncJob : EmployeeSyncJob
    {
        private const int PageSize = 100;
        private readonly IDocumentService _documentService;
        private readonly ITransportListener _transportListener;

        public MailSyncJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, int employeeID, IEmployeeService employeeService,
            IExchangeServiceManagement exchangeServiceManagement, IDocumentService documentService, ITransportListener transportListener)
            : base(loggerFactory, jobFactory, "MailSyncJob", employeeID, employeeService, exchangeServiceManagement)
        {
            _documentService = documentService;
            _transportListener = transportListener;
        }

        protected override void Run()
        {
            var started = DateTime.Now;
            var exchangeService = Connect(out var employee);
            if (exchangeService == null)
            {
                return;
            }
            var settings = employee.ExchangeMailSettings ?? new OMXMailSettings();
            var since = new[] { settings.SyncMailFromDate, employee.ExchangeMailLastSyncDate, OMXUtility.nullDate }.Max();
            var imported = 0;
            foreach (var folder in settings.InboxFolders ?? new List<string>())
            {
                imported += Import(exchangeService, employee, settings, new FolderId(folder), true, since, settings.InboxDocumentCategory);
            }
            foreach (var folder in settings.SentFolders ?? new List<string>())
            {
                imported += Import(exchangeService, employee, settings, new FolderId(folder), false, since, settings.SentDocumentCategory);
            }

            employee.ExchangeMailLastSyncDate = started;
            _employeeService.UpdateEmployee(employee);
            if (imported > 0)
            {
                _transportListener.EnqueueMessage(new TransportMessage<RefreshOTDocumentsListMessage> { To = TransportClientType.OutlookTime, Message = new RefreshOTDocumentsListMessage() });
            }
            _logger.Trace(string.Format("[OMX] [{0}] Mail sync done: {1} document(s) filed.", _syncJobName, imported));
        }

        private int Import(ExchangeService exchangeService, EmployeeModel employee, OMXMailSettings settings, FolderId folder, bool inbox, DateTime since, int? categoryID)
        {
            var messages = new List<EmailMessage>();
            var view = new ItemView(PageSize);
            FindItemsResults<Item> results;
            do
            {
                results = exchangeService.FindItems(folder, new SearchFilter.IsGreaterThanOrEqualTo(ItemSchema.DateTimeReceived, since), view);
                messages.AddRange(results.Items.OfType<EmailMessage>().Where(x => x.IsRead || settings.ImportUnreadEmails == true));
                view.Offset += PageSize;
            }
            while (results.MoreAvailable);

            var imported = 0;
            foreach (var message in messages)
            {
                try
                {
                    var addresses = inbox ? new List<EmailAddress> { message.From } : message.ToRecipients.ToList();
                    var contactIDs = addresses.Where(x => x != null).Select(x => FindContactByEmail(x.Address, employee.CompanyID)).Where(x => x.HasValue).Select(x => x.Value)
                        .Distinct().Where(x => !(settings.BlackListContacts ?? new List<OMXSelectedContact>()).Any(b => b.ID == x && b.Source == Utility.OMXContactSource.Contact)).ToList();
                    if (!contactIDs.Any() && settings.ImportUnknownToUnspecified == true && OMXUtility.FindUnspecifiedID(employee.CompanyID) != 0)
                    {
                        contactIDs.Add(OMXUtility.FindUnspecifiedID(employee.CompanyID));
                    }
                    if (!contactIDs.Any())
                    {
                        continue;
                    }
                    var content = message.MimeContent.Content;
                    foreach (var contactID in contactIDs)
                    {
                        _documentService.SaveEmail(contactID, employee.EmployeeID, message.Subject, message.DateTimeReceived, content, categoryID);
                        imported++;
                    }
                    if (settings.DeleteAfterImport == true)
                    {
                        message.Delete(DeleteMode.MoveToDeletedItems);
                    }
                }
                catch (Exception ex)
                {
                    _logger.Debug(string.Format("[OMX] [{0}] Failed to file e-mail \"{1}\".", _syncJobName, message.Subject), ex);
                }
            }
            return imported;
        }

        private static int? FindContactByEmail(string address, int companyID)
        {
            if (string.IsNullOrWhiteSpace(address))
            {
                return null;
            }
            var id = Utility.RunScalar("SELECT TOP 1 fldContactID FROM tblContacts WHERE fldCompanyID = @p0 AND fldEmailAddress = @p1 ORDER BY fldContactID",
                new SqlParameter("@p0", companyID), new SqlParameter("@p1", address.Trim()));
            return id == null || id is DBNull ? (int?)null : Convert.ToInt32(id);
        }
    }
}
