/*
 * Payload-free message: the RefreshOTContactList label alone is the signal.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("RefreshOTContactList")]
    public class RefreshOTContactListMessage
    {
    }
}
