/*
 * Refresh message listing appointment ids; appointmentsToRefresh is null until assigned.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("RefreshOTCalendarList")]
    public class RefreshOTCalendarMessage
    {
        public List<int> appointmentsToRefresh { get; set; }
    }
}
