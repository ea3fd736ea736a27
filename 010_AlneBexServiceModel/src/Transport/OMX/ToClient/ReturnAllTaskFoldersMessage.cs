/*
 * Reply carrying task folders as a string-to-string dictionary together with an integer
 * authentication status.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("ReturnAllTaskFolders")]
    public class ReturnAllTaskFoldersMessage
    {
        public Dictionary<string, string> TaskFolders { get; set; }
        public int AuthenticationStatus { get; set; }
    }
}
