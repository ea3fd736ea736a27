/*
 * Refresh message grouping contact ids by ContactType, one id list per type key; null until
 * assigned.
 */
using AlneBex.ServiceModel.Transport.OMX.Data_Classes;
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("RefreshOTContacts")]
    public class RefreshOTContactsMessage
    {
        public Dictionary<ContactType, List<int>> contactsToRefresh { get; set; }
    }
}
