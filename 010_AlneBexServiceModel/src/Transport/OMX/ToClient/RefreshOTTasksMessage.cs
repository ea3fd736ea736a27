/*
 * Refresh message grouping task ids by TaskType, labeled RefreshOTTaksList to match
 * OMXTransportMessageLabels.RefreshOTTasksMessage.
 */
using AlneBex.ServiceModel.Transport.OMX.Data_Classes;
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("RefreshOTTaksList")]
    public class RefreshOTTasksMessage
    {
        public Dictionary<TaskType, List<int>> tasksToRefresh { get; set; }
    }
}
