namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The portal invoice to delete and its tax entity.
    /// </summary>
    public class DeleteInvoiceDTO
    {
        public int TaxEntity_ID { get; set; }
        public int InvoiceID { get; set; }
    }
}
