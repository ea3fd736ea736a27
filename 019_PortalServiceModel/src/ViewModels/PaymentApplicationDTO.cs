using System;

namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A payment applied to a portal invoice; APXPaymentInfo holds the card payment's details (JSON)
    /// when the client paid on the portal.
    /// </summary>
    public class PaymentApplicationDTO
    {
        public int ID { get; set; }
        public int InvoiceID { get; set; }
        public decimal? PaymentAmount { get; set; }
        public string APXPaymentInfo { get; set; }
        public DateTime AppliedDate { get; set; }
    }
}
