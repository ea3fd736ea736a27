/*
 * Reply carrying mail folders and authentication status, plus a DMS access flag and error text the
 * other folder replies lack.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("ReturnAllMailFolders")]
    public class ReturnAllMailFoldersMessage
    {
        public Dictionary<string, string> MailFolders { get; set; }
        public int AuthenticationStatus { get; set; }

        public bool CanAccessDMS { get; set; }
        public string ErrorMessage { get; set; }
    }
}
