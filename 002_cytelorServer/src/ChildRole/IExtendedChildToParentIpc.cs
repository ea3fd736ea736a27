using ChildProcesses;
using System.ServiceModel;
using cytelor.ManagementContract;

namespace cytelor.Server.ChildRole
{
    /// <summary>
    /// What a child sends its parent: log lines, its config's status and database update notices.
    /// </summary>
    [ServiceContract]
    public interface IExtendedChildToParentIpc : IChildParentIpc
    {
        [OperationContract]
        void LogMessage(string configName, string level, string message);

        [OperationContract]
        void UpdateChildStatus(string configName, ConfigStatus status);

        [OperationContract]
        void PostDatabaseUpdatedNotification(string version);
    }
}
