/*
 * Extends the generic repository for Invoice over tblInvoice with two payment-creating operations,
 * each built from invoice and pay-now status data and returning a pair of IDs named
 * invoicePaymentID and paymentID.
 */
using System.Linq.Expressions;

using LinqLayer;
using AlneBex.DAL.Optimizations;

namespace AlneBex.DAL.Repositories
{
	public interface IInvoiceRepository : IRepository<Invoice, LinqLayer.tblInvoice>
	{
		(int invoicePaymentID, int paymentID) PayNowCreatePayment(Invoice item, APXPayNowStatusResponse payNowStatus, int contactID);
		(int invoicePaymentID, int paymentID) OldPayNowCreatePayment(Invoice item, OldPaymentStatusItemResponse payNowPayment, OldAPXPayNowHistoryResponse payNowHistory);	
	}
}
