using System;

namespace PortalService.ServiceModel
{
	public interface IInvoice
	{
		int InvoiceID { get; }
		int ContactID { get; }
		int InvoiceNumber { get; }
		DateTime InvoiceDate { get; }
		double Amount { get; }
		double Balance { get; }
	}
}
