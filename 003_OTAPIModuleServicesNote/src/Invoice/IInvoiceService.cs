using AlneBex.DAL.Repositories;

namespace OTAPI.Module.Services.Invoice
{
    public interface IInvoiceService
    {
        /// <summary>
        /// Reads the invoice with the given ID through the caller's repository.
        /// </summary>
        LinqLayer.Invoice GetInvoiceFromRepository(IInvoiceRepository invoiceRepository, int invoiceId);
    }
}
