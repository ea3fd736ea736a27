namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A saved card or bank account of a tax entity's payer; the portal answers with an
    /// APXPaymentMethodDTO.
    /// </summary>
    public class CreateAPXPaymentMethodDTO
    {
        public int TaxEntityID { get; set; }
        public string PayerID { get; set; }
        public string PaymentMethodID { get; set; }
        public string PaymentType { get; set; }
        public string FourDigitNum { get; set; }
        public string ExpirationDate { get; set; }
        public string AccountName { get; set; }
        public bool IsCreditCard { get; set; }
    }
}
