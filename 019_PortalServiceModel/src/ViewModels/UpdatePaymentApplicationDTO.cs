using System;

namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A payment application already on the portal (ID is its portal id).
    /// </summary>
    public class UpdatePaymentApplicationDTO
    {
        public int ID { get; set; }
        public int InvoiceID { get; set; }
        public decimal PaymentAmount { get; set; }
        public DateTime AppliedDate { get; set; }
    }
}
