namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The portal payment application to delete (PaymentID is its portal id) and its invoice.
    /// </summary>
    public class DeletePaymentApplicationDTO
    {
        public int PaymentID { get; set; }
        public int InvoiceID { get; set; }
    }
}
