using AlneBex.DAL.Repositories;
using System;
using System.Linq;

namespace OTAPI.Module.Services.Invoice
{
    public class InvoiceService : IInvoiceService
    {
        /// <summary>
        /// Throws when no invoice has the ID.
        /// </summary>
        public LinqLayer.Invoice GetInvoiceFromRepository(IInvoiceRepository invoiceRepository, int invoiceId)
        {
            var invoice = invoiceRepository.Get(db => db.tblInvoices.Where(x => x.fldInvoiceID == invoiceId)).FirstOrDefault();
            if (invoice == null)
                throw new Exception($"Invoice with ID = {invoiceId} was not found");
            return invoice;
        }
    }
}
