/*
 * Extends the generic repository for RetainerRequest over tblRetainerRequest with creating a
 * payment from pay-now status for a contact, returning an int.
 */
using System.Linq.Expressions;

using LinqLayer;
using AlneBex.DAL.Optimizations;

namespace AlneBex.DAL.Repositories
{
	public interface IRetainerRequestRepository : IRepository<RetainerRequest, LinqLayer.tblRetainerRequest>
	{
		int RetainerRequestCreatePayment(APXPayNowStatusResponse payNowStatus, int contactID);
	}
}
