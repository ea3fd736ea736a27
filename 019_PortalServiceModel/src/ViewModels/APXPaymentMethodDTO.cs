namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A saved payment method on the portal (ID is its portal id).
    /// </summary>
    public class APXPaymentMethodDTO
    {
        public int ID { get; set; }
        public int TaxEntityID { get; set; }
        public string PayerID { get; set; }
        public string PaymentMethodID { get; set; }
        public string PaymentType { get; set; }
        public string FourDigitNum { get; set; }
        public string ExpirationDate { get; set; }
        public string AccountName { get; set; }
        public bool? IsCreditCard { get; set; }
    }
}
