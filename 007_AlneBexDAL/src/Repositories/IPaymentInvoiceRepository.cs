using LinqLayer;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Links between payments and invoices from tblPaymentInvoice.
	/// </summary>
	public interface IPaymentInvoiceRepository : IRepository<PaymentInvoice, tblPaymentInvoice>
	{
	}
}
