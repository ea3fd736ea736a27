namespace AlneBex.ServiceModel.Relay.Models.OTAPIModels.Payment
{
    /// <summary>
    /// A Pay Now payment request: the invoice whose Pay Now token was paid.
    /// </summary>
    public class PaymentPayNowModel
    {
        public int InvoiceId { get; set; }
    }
}
