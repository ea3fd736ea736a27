using System;

namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// An invoice already on the portal (ID is its portal id), with its balance and pay-now link.
    /// </summary>
    public class UpdateInvoiceDTO
    {
        public int ID { get; set; }
        public int TaxEntityID { get; set; }
        public double Balance { get; set; }
        public DateTime InvoiceDate { get; set; }
        public long InvoiceNumber { get; set; }
        public double InvoiceTotal { get; set; }
        public string PayNowURL { get; set; }
        public bool PayNowIsPaid { get; set; }
        public DateTime PayNowExpirationDate { get; set; }
    }
}
