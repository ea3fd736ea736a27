using System;
using System.Collections.Generic;
using System.Linq;
using AutoMapper;
using Common.Logging;
using Microsoft.Exchange.WebServices.Data;
using AlneBex.DAL.Repositories;
using AlneBex.Jobs;
using AlroLor.Module.Jobs.Job_Interfaces;
using AlroLor.Module.Models;
using AlroLor.Module.Services;

namespace AlroLor.Module.Jobs
{
    /// <summary>
    /// Keeps the employee's chosen contacts (with their alternate contacts and dependants, if
    /// chosen) in the mailbox's contact folder, one way, through OTToEWSMappings. Each mailbox
    /// contact carries its record's link ("OTContact-", "OTAltContact-" or "OTDependant-" and the
    /// ID); records changed since the last sync are written again, missing ones added, and linked
    /// mailbox contacts whose record is no longer chosen deleted, as the employee's add, update and
    /// delete settings allow.
    /// </summary>
    public class ContactSyncJob : EmployeeSyncJob, IContactSyncJob
    {
        private const int PageSize = 500;
        private readonly IMapper _mapper;
        private readonly Func<IContactRepository> _contactFactory;
        private readonly Func<IAlternateRepository> _alternateFactory;
        private readonly Func<IDependentRepository> _dependentFactory;

        public ContactSyncJob(ILoggerFactoryAdapter loggerFactory, Func<IJob> jobFactory, int employeeID, IEmployeeService employeeService,
            IExchangeServiceManagement exchangeServiceManagement, IMapper mapper, Func<IContactRepository> contactFactory,
            Func<IAlternateRepository> alternateFactory, Func<IDependentRepository> dependentFactory)
            : base(loggerFactory, jobFactory, "ContactSyncJob", employeeID, employeeService, exchangeServiceManagement)
        {
            _mapper = mapper;
            _contactFactory = contactFactory;
            _alternateFactory = alternateFactory;
            _dependentFactory = dependentFactory;
        }

        protected override void Run() => ContactSyncTask();

        public void ContactSyncTask()
        {
            var started = DateTime.Now;
            var exchangeService = Connect(out var employee);
            if (exchangeService == null)
            {
                return;
            }
            var folder = string.IsNullOrEmpty(employee.ExchangeContactFolderToSync) ? new FolderId(WellKnownFolderName.Contacts) : new FolderId(employee.ExchangeContactFolderToSync);
            var linked = GetLinkedContacts(exchangeService, folder);
            var chosen = new HashSet<string>();

            // The employee's company's contacts that pass each of the employee's non-empty choice lists.
            var companyID = employee.CompanyID;
            var groups = employee.ExchangeContactGroupsToSync ?? new List<int>();
            var managers = employee.ExchangeAccountManagersToSync ?? new List<int>();
            var types = employee.ExchangeContactTypesToSync ?? new List<int>();
            var entities = employee.ExchangeEntityTypesToSync ?? new List<int>();
            var professions = employee.ExchangeProfessionsToSync ?? new List<int>();
            var offices = employee.ExchangeOfficesToSync ?? new List<int>();
            bool anyGroup = groups.Count == 0, anyManager = managers.Count == 0, anyType = types.Count == 0, anyEntity = entities.Count == 0,
                anyProfession = professions.Count == 0, anyOffice = offices.Count == 0;
            List<int> contactIDs;
            using (var contacts = _contactFactory())
            {
                var selected = contacts.Get(db => db.tblContacts.Where(c => c.fldCompanyID == companyID
                    && (anyManager || managers.Contains(c.fldAssignedEmpID ?? 0))
                    && (anyType || types.Contains(c.fldContactTypeID ?? 0))
                    && (anyEntity || entities.Contains(c.fldEntityTypeID ?? 0))
                    && (anyProfession || professions.Contains(c.fldProfessionID ?? 0))
                    && (anyOffice || offices.Contains(c.fldOfficeID ?? 0))
                    && (anyGroup || db.ContactGroupContacts.Any(g => g.ContactID == c.fldContactID && groups.Contains(g.ContactGroupID ?? 0)))));
                contactIDs = selected.Select(x => x.ContactID).ToList();
                foreach (var contact in selected)
                {
                    Push(exchangeService, folder, employee, "OTContact-" + contact.ContactID, contact.ModifiedDate, contact, linked, chosen);
                }
            }
            if (employee.ExchangeSyncAlts)
            {
                using (var alternates = _alternateFactory())
                {
                    foreach (var alternate in alternates.Get(db => db.tblAltContacts.Where(x => contactIDs.Contains(x.fldContactID ?? 0))))
                    {
                        Push(exchangeService, folder, employee, "OTAltContact-" + alternate.AltContactID, alternate.ModifiedDate, alternate, linked, chosen);
                    }
                }
            }
            if (employee.ExchangeSyncDependents)
            {
                using (var dependants = _dependentFactory())
                {
                    foreach (var dependant in dependants.Get(db => db.tblFamilyInfos.Where(x => contactIDs.Contains(x.fldContactID ?? 0))))
                    {
                        Push(exchangeService, folder, employee, "OTDependant-" + dependant.FamilyInfoID, dependant.ModifiedDate, dependant, linked, chosen);
                    }
                }
            }
            if (employee.ExchangeDeleteContacts)
            {
                foreach (var orphan in linked.Where(x => !chosen.Contains(x.Key)))
                {
                    _logger.Trace(string.Format("[OMX] [{0}] Deleting mailbox contact {1}, whose record is no longer synced.", _syncJobName, orphan.Key));
                    orphan.Value.Delete(DeleteMode.MoveToDeletedItems);
                }
            }

            employee.ExchangeContactLastSyncDate = started;
            _employeeService.UpdateEmployee(employee);
            _logger.Trace(string.Format("[OMX] [{0}] Contact sync done: {1} record(s) synced.", _syncJobName, chosen.Count));
        }

        /// <summary>The folder's mailbox contacts that carry a record link, by link.</summary>
        private static Dictionary<string, Contact> GetLinkedContacts(ExchangeService exchangeService, FolderId folder)
        {
            var linked = new Dictionary<string, Contact>();
            var view = new ItemView(PageSize) { PropertySet = OMXUtility.contactPropertySet };
            FindItemsResults<Item> results;
            do
            {
                results = exchangeService.FindItems(folder, view);
                foreach (var contact in results.Items.OfType<Contact>())
                {
                    if (contact.TryGetProperty(OMXUtility.extendedPropertyOTLinkID, out string link) && !string.IsNullOrEmpty(link))
                    {
                        linked[link] = contact;
                    }
                }
                view.Offset += PageSize;
            }
            while (results.MoreAvailable);
            return linked;
        }

        private void Push(ExchangeService exchangeService, FolderId folder, EmployeeModel employee, string link, DateTime modified, object record,
            Dictionary<string, Contact> linked, HashSet<string> chosen)
        {
            chosen.Add(link);
            try
            {
                if (linked.TryGetValue(link, out var existing))
                {
                    if (employee.ExchangeUpdateContacts && modified > employee.ExchangeContactLastSyncDate)
                    {
                        var contact = Contact.Bind(exchangeService, existing.Id);
                        _mapper.Map(record, contact, record.GetType(), typeof(Contact));
                        contact.Update(ConflictResolutionMode.AlwaysOverwrite);
                    }
                }
                else if (employee.ExchangeAddContacts)
                {
                    var contact = new Contact(exchangeService);
                    _mapper.Map(record, contact, record.GetType(), typeof(Contact));
                    contact.SetExtendedProperty(OMXUtility.extendedPropertyOTLinkID, link);
                    contact.Save(folder);
                }
            }
            catch (Exception ex)
            {
                _logger.Debug(string.Format("[OMX] [{0}] Failed to sync record {1} to the mailbox.", _syncJobName, link), ex);
            }
        }
    }
}
