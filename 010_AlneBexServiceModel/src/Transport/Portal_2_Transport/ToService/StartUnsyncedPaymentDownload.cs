/*
 * Empty request whose StartUnsyncedPaymentDownload label is its whole content.
 */
using System;

namespace AlneBex.ServiceModel.Transport.Portal_2_Transport.ToService
{
    [Serializable]
    [MessageLabel("StartUnsyncedPaymentDownload")]
    public class StartUnsyncedPaymentDownload
    {

    }
}
