using ChildProcesses;
using System.ServiceModel;

namespace cytelor.Server.ParentRole
{
    /// <summary>
    /// What the parent asks of a child: start the server for one company, and stop it.
    /// </summary>
    [ServiceContract]
    public interface IExtendedParentToChildIpc : IParentChildIpc
    {
        [OperationContract]
        void StartServer(string displayName, string sqlConnectionString, string portalEndpoint);

        [OperationContract]
        void StopServer();
    }
}
