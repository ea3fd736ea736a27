/*
 * Serializable message with no fields, labelled by the attribute with a string that differs from
 * its class name.
 */
using System;

namespace AlneBex.ServiceModel.Transport.Portal_2_Transport.ToService
{
    #region StartRecurringPaymentDownload
    [Serializable, MessageLabelAttribute("StartOldRecurringPaymentDownload")]
    public class StartRecurringPaymentDownload
    {
        public StartRecurringPaymentDownload()
        { }
    }
    #endregion StartRecurringPaymentDownload
}
