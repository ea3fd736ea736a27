/*
 * Reads deleted-item audit entries through an AuditCore that the factory builds once, returning
 * the AuditItems list from the result. Unlike the other repositories, it holds its AuditCore
 * readonly and has no Dispose.
 */
using LinqLayer;
using LinqLayer.AuditCore;
using System;
using System.Collections.Generic;

namespace AlneBex.DAL.Repositories {
    public class AuditLogRepository : IAuditLogRepository {
        private readonly AuditCore auditCore;
        private AuditCore AuditCore => auditCore;

        public AuditLogRepository(Func<AuditCore> auditCoreFactory) {
            auditCore = auditCoreFactory();
        }

        /// <summary>
        /// The name and both date strings are passed through unparsed, so their accepted format is
        /// whatever AuditCore takes.
        /// </summary>
        public List<AuditHistory.AuditEntry> GetObjectDeletedItemsByAuditDate(string objectName, string beginDate, string endDate) {
            return AuditCore.GetObjectDeletedItemsByAuditDate(objectName, beginDate, endDate).AuditItems;
        }
    }
}
