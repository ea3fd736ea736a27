/*
 * Returns audit entries for deleted objects of a given type between two dates passed as strings.
 */
using System.Collections.Generic;
using LinqLayer.AuditCore;

namespace AlneBex.DAL.Repositories
{
	public interface IAuditLogRepository
	{
		List<LinqLayer.AuditCore.AuditHistory.AuditEntry> GetObjectDeletedItemsByAuditDate(string objectType, string beginDate, string endDate);
	}
}
