/*
 * Serializable message with no fields, so its type and attached label are its only content.
 */
using System;

namespace AlneBex.ServiceModel.Transport.Portal_2_Transport.ToService
{
    #region StartPayNowDownload
    [Serializable, MessageLabelAttribute("StartOldPayNowDownload")]
    public class StartPayNowDownload
    {
        public StartPayNowDownload()
        { }
    }
    #endregion StartPayNowDownload
}
