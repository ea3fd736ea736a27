using System.Linq.Expressions;

using LinqLayer;
using AlneBex.DAL.Optimizations;

namespace AlneBex.DAL.Repositories
{
	/// <summary>
	/// Invoice repository that can also record online payments.
	/// </summary>
	public interface IInvoiceRepository : IRepository<Invoice, LinqLayer.tblInvoice>
	{
		(int InvoiceID, int OutStandingCount) PayNowCreatePayment(Invoice item, APXPayNowStatusResponse payNowStatus, int contactID);
		(int InvoiceID, int OutStandingCount) OldPayNowCreatePayment(Invoice item, OldPaymentStatusItemResponse payNowPayment, OldAPXPayNowHistoryResponse payNowHistory);	
	}
}
