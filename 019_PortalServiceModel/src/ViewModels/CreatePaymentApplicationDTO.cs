using System;

namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// An amount of a payment applied to a portal invoice; the portal answers with a
    /// PaymentApplicationDTO.
    /// </summary>
    public class CreatePaymentApplicationDTO
    {
        public int InvoiceID { get; set; }
        public decimal PaymentAmount { get; set; }
        public DateTime AppliedDate { get; set; }
    }
}
