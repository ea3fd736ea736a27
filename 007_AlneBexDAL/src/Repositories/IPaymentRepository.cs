using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Payments stored as tblPayment rows.
	/// </summary>
	public interface IPaymentRepository : IRepository<Payment, tblPayment>
	{
	}
}
