/*
 * Empty message; its Transport.TestOTXConnection label is the whole content.
 */
using System;

namespace AlneBex.ServiceModel.Transport.ToClient
{
    [Serializable]
    [MessageLabel("Transport.TestOTXConnection")]
    public class TestOTXConnectionMessage
    {
    }
}
