/*
 * Two Portal2 refresh messages: one lists document ids, the other invoice and payment ids. Their
 * labels equal the Portal2TransportMessageLabels values, and every list is null until assigned.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.Portal2Transport.ToClient
{
    [Serializable]
    [MessageLabel("RefreshOTDocumentsPortal2")]

    public class RefreshOTDocumentsMessagePortal2
    {
        public RefreshOTDocumentsMessagePortal2() { }

        public List<int> DocumentIDs { get; set; }
    }

    [Serializable]
    [MessageLabel("RefreshOTInvoicesAndPayments")]
    public class RefreshOTInvoicesAndPaymentsMessage
    {
        public RefreshOTInvoicesAndPaymentsMessage() { }

        public List<int> InvoiceIDs { get; set; }
        public List<int> PaymentIDs { get; set; }
    }


}
