/*
 * Parent-side handler for calls that a child process makes. Each method passes the child's log
 * lines, status changes or database-update notices on to static methods of cytelorStartUp, tagged
 * with the child's configuration name where one is given.
 */
using ChildProcesses;
using System;
using cytelor.ManagementContract;
using cytelor.Server;

namespace cytelor.Server.ChildRole
{
    public class ExtendedChildToParentIpc : ChildParentIpc, IExtendedChildToParentIpc
    {
        public void LogMessage(string configName, string level, string message)
        {
            
            // Each Environment.NewLine becomes a space, so a multi-line child message turns into
            // one log entry. A message that is only whitespace after this is dropped.
            message = message.Replace(Environment.NewLine, " ");
            if (!string.IsNullOrWhiteSpace(message))
                cytelorStartUp.LogStuff(level, configName + " : " + message);
        }

        public void UpdateChildStatus(string configName, ConfigStatus status)
        {
            cytelorStartUp.UpdateServiceStatus(configName, status);
        }


        public void PostDatabaseUpdatedNotification(string version)
        {
            cytelorStartUp.NotifyProgramToUpdate (version);

        }
    }
}
