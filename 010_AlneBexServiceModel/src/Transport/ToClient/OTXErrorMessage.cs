/*
 * Message carrying only error text, under the Transport.OTXError label.
 */
using System;

namespace AlneBex.ServiceModel.Transport.ToClient
{
    [Serializable]
    [MessageLabel("Transport.OTXError")]
    public class OTXErrorMessage
    {
        public string Message { get; set; }
    }
}
