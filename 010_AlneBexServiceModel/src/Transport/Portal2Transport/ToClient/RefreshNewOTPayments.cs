/*
 * Message listing new payment ids in NewPaymetnIDs, labeled RefreshNewOTPaymentsMessage though the
 * class omits that suffix.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.Portal2Transport.ToClient
{
    [Serializable]
    [MessageLabel("RefreshNewOTPaymentsMessage")]

    public class RefreshNewOTPayments
    {
        public RefreshNewOTPayments() { }

        public List<int> NewPaymetnIDs { get; set; }
    }
}
