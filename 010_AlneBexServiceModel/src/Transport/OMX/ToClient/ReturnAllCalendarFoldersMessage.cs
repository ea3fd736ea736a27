/*
 * Reply carrying calendar folders as a string-to-string dictionary together with an integer
 * authentication status.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.OMX.ToClient
{
    [Serializable]
    [MessageLabel("ReturnAllCalendarFolders")]
    public class ReturnAllCalendarFoldersMessage
    {
        public Dictionary<string, string> CalendarFolders { get; set; }
        public int AuthenticationStatus { get; set; }
    }
}
