using System;

namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// A new invoice for a tax entity; sent with its PDF. The portal answers with an InvoiceDTO.
    /// </summary>
    public class CreateInvoiceDTO
    {
        public int TaxEntity_ID { get; set; }
        public double Balance { get; set; }
        public DateTime InvoiceDate { get; set; }
        public long InvoiceNumber { get; set; }
        public double InvoiceTotal { get; set; }
        public string PayNowURL { get; set; }
        public DateTime PayNowExpirationDate { get; set; }
    }
}
