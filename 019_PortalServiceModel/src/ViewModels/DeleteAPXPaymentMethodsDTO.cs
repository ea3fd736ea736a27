namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The portal id of the payment method to delete.
    /// </summary>
    public class DeleteAPXPaymentMethodsDTO
    {
        public int PaymentMethodID { get; set; }
    }
}
