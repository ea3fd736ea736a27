using System;

namespace PortalService.ServiceModel
{
	/// <summary>
	/// The part of a payment applied to one invoice.
	/// </summary>
	public interface IPaymentInvoice
	{
		int PaymentInvoiceID { get; }
		int PIInvoiceID { get; }
		decimal PIAmount { get; }
		DateTime PIDate { get; }
		/// <summary>The portal's id of this application, 0 before it is on the portal.</summary>
		int PortalID { get; }
	}
}
