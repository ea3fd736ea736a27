/*
 * Reply carrying contact folders as a string-to-string dictionary together with an integer
 * authentication status.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("ReturnAllContactFolders")]
    public class ReturnAllContactFoldersMessage
    {
        public Dictionary<string, string> ContactFolders { get; set; }
        public int AuthenticationStatus { get; set; }
    }
}
