namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The portal's answer to a new invoice: its portal id.
    /// </summary>
    public class InvoiceDTO
    {
        public int ID { get; set; }
    }
}
