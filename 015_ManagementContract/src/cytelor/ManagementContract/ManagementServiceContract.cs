using System;
using System.Collections.Generic;
using System.ServiceModel;
using System.Threading.Tasks;

namespace cytelor.ManagementContract
{
    /// <summary>
    /// Bits can be combined. None is zero, the status of a config the server has not seen;
    /// NoStatus is 1 rather than an empty set.
    /// </summary>
    [Flags]
    public enum ConfigStatus
    {
        /// <summary>
        /// no status known for the config
        /// </summary>
        None = 0,
        /// <summary>
        /// it may or may not have a service
        /// </summary>
        NoStatus = 1,
        /// <summary>
        /// process starting
        /// </summary>
        ProcessStarting = 1 << 1,
        /// <summary>
        /// process is started
        /// may indicate exit if no service
        /// </summary>
        ProcessStarted = 1 << 2,
        /// <summary>
        /// service starting
        /// </summary>
        ServiceStarting = 1 << 3,
        /// <summary>
        /// service is running
        /// </summary>
        ServiceRunning = 1 << 4,
        /// <summary>
        /// service is stopping
        /// </summary>
        ServiceStopping = 1 << 5,
        /// <summary>
        /// Process Stopping
        /// </summary>
        ProcessStopping = 1 << 6,
        /// <summary>
        /// Process Stopped
        /// </summary>
        ProcessStopped = 1 << 7,
        /// <summary>
        /// process is faulted
        /// </summary>
        Faulted = 1 << 8,
        /// <summary>
        /// the parent is starting a child for the config
        /// </summary>
        Starting = 1 << 9,
        /// <summary>
        /// the child process is created, its channel not yet open
        /// </summary>
        StartingProcess = 1 << 10,
        /// <summary>
        /// the config is sent to the child
        /// </summary>
        StartingConfig = 1 << 11,
        /// <summary>
        /// the child is connecting its server
        /// </summary>
        Connecting = 1 << 12,
        /// <summary>
        /// the child's server is connected
        /// </summary>
        Connected = 1 << 13,
        /// <summary>
        /// the server is started
        /// </summary>
        Started = 1 << 14,
        /// <summary>
        /// the child is disconnecting its server
        /// </summary>
        Disconnecting = 1 << 15,
        /// <summary>
        /// the child's server is disconnected
        /// </summary>
        Disconnected = 1 << 16,
        /// <summary>
        /// the child process has stopped cleanly
        /// </summary>
        Stopped = 1 << 17,
    }

    /// <summary>
    /// callback contract for management service
    /// </summary>
    public interface IManagementCallback
    {
        /// <summary>
        /// Called to to log a message from the server
        /// </summary>
        /// <param name="message">message</param>
        /// <param name="error">error</param>
        [OperationContract(IsOneWay = true)]
        void Log(string message, string error);

        /// <summary>
        /// Called when configuration status changes
        /// </summary>
        /// <param name="ConfigName">the configuration name that changed</param>
        /// <param name="status">the new status</param>
        [OperationContract(IsOneWay = true)]
        void StatusChanged(string ConfigName, ConfigStatus status);
    }

    /// <summary>
    /// Contract for management service
    /// </summary>
    [ServiceContract(CallbackContract = typeof(IManagementCallback))]
    public interface IManagementService
    {
        /// <summary>
        /// Subscribe to callbacks
        /// </summary>
        [OperationContract]
        bool Subscribe();

        /// <summary>
        /// Unsubscribe from callbacks
        /// </summary>
        [OperationContract]
        bool Unsubscribe();

        /// <summary>
        /// Task-returning operations let the client await the reply instead of blocking on it.
        /// </summary>
        [OperationContract]
        Task<List<SQLConfig>> GetSqlConfigurations();
        [OperationContract]
        void SetSqlConfigurations(List<SQLConfig> configs);

        /// <summary>
        /// A config is matched by an identity decided on the service side, either replaced or
        /// appended.
        /// </summary>
        [OperationContract]
        Task UpdateOrAddSqlConfig(SQLConfig sql);
        [OperationContract]
        Task DeleteConfig(string FolderName);

        /// <summary>
        /// Spawns the process and starts the service
        /// </summary>
        [OperationContract]
        void StartService();

        /// <summary>
        /// Stop the service
        /// </summary>
        [OperationContract]
        void StopService();

        /// <summary>
        /// Restart the processses and start service
        /// </summary>
        [OperationContract]
        void RestartService();

        /// <summary>
        /// Gets the process/service status of a given config
        /// </summary>
        /// <param name="Name">the name of the config to check</param>
        /// <returns>the status if found</returns>
        [OperationContract]
        ConfigStatus GetConfigStatus(string Name);

        /// <summary>
        /// Builds the config name from the connection triple, so clients can look up status without
        /// knowing the naming scheme.
        /// </summary>
        [OperationContract]
        string GetConfigName(string server, string instance, string database);

        /// <summary>
        /// Unlike StartService, this acts on one named config rather than all of them.
        /// </summary>
        [OperationContract]
        Task StartSpecificServiceName(string configName);

        [OperationContract]
        Task StopSpecificServiceName(string configName);
    }

    /// <summary>
    /// IManagementService as it goes over the wire: the same contract name, namespace and actions,
    /// with the replies of its Task-returning operations as plain results. The service is hosted and
    /// the client calls through this one, as Mono's WCF has no Task-based operations.
    /// </summary>
    [ServiceContract(Name = nameof(IManagementService), CallbackContract = typeof(IManagementCallback))]
    public interface ISyncManagementService
    {
        [OperationContract]
        bool Subscribe();
        [OperationContract]
        bool Unsubscribe();
        [OperationContract]
        List<SQLConfig> GetSqlConfigurations();
        [OperationContract]
        void SetSqlConfigurations(List<SQLConfig> configs);
        [OperationContract]
        void UpdateOrAddSqlConfig(SQLConfig sql);
        [OperationContract]
        void DeleteConfig(string FolderName);
        [OperationContract]
        void StartService();
        [OperationContract]
        void StopService();
        [OperationContract]
        void RestartService();
        [OperationContract]
        ConfigStatus GetConfigStatus(string Name);
        [OperationContract]
        string GetConfigName(string server, string instance, string database);
        [OperationContract]
        void StartSpecificServiceName(string configName);
        [OperationContract]
        void StopSpecificServiceName(string configName);
    }
}
