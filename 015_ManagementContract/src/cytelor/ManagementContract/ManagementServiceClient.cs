/*
 * Adapts the synchronous wire contract ISyncManagementService to the Task-based
 * IManagementService, so callers use the async interface while the proxy channel speaks the
 * synchronous one. The InstanceContext given at construction holds the callback object that
 * receives the server's one-way Log and StatusChanged calls over the same duplex channel.
 */
using System;
using System.Collections.Generic;
using System.ServiceModel;
using System.Threading.Tasks;

namespace cytelor.ManagementContract
{
    /// <summary>
    /// Client for connecting to management service
    /// </summary>
    public class ManagementServiceClient : DuplexClientBase<ISyncManagementService>, IManagementService
    {
        /// <summary>
        /// The binding must match the host's, for example net.tcp for the address
        /// WCFUris.ManagementServiceURI builds, or opening the channel fails.
        /// </summary>
        public ManagementServiceClient(InstanceContext callbackInstance, System.ServiceModel.Channels.Binding binding, EndpointAddress remoteAddress) : base(callbackInstance, binding, remoteAddress)
        {
        }

        public Task DeleteConfig(string FolderName)
        {
            // Every member forwards to the proxy channel, the Task-returning ones on a pool thread.
            // Faults and timeouts surface as WCF communication exceptions, either from the call or
            // from the returned task.
            return Task.Run(() => Channel.DeleteConfig(FolderName));
        }

        public string GetConfigName(string server, string instance, string database)
        {
            return Channel.GetConfigName(server, instance, database);
        }

        public ConfigStatus GetConfigStatus(string Name)
        {
            return Channel.GetConfigStatus(Name);
        }

        public Task<List<SQLConfig>> GetSqlConfigurations()
        {
            // The list is the task's result once the blocking wire call returns on the pool
            // thread.
            return Task.Run(() => Channel.GetSqlConfigurations());
        }

        public void RestartService()
        {
            Channel.RestartService();
        }
        public Task StartSpecificServiceName(string configName)
        {
            return Task.Run(() => Channel.StartSpecificServiceName(configName));
        }

        public void StartService()
        {
            Channel.StartService();
        }

        public Task StopSpecificServiceName(string configName)
        {
            return Task.Run(() => Channel.StopSpecificServiceName(configName));
        }

        public void StopService()
        {
            Channel.StopService();
        }

        /// <summary>
        /// Registers this client's callback channel with the server; the bool is the server's
        /// reply, not a local check.
        /// </summary>
        public bool Subscribe()
        {
            return Channel.Subscribe();
        }

        public bool Unsubscribe()
        {
            return Channel.Unsubscribe();
        }

        /// <summary>
        /// Stays synchronous here, unlike UpdateOrAddSqlConfig, because IManagementService declares
        /// it that way.
        /// </summary>
        public void SetSqlConfigurations(List<SQLConfig> configs)
        {
            Channel.SetSqlConfigurations(configs);
        }

        public Task UpdateOrAddSqlConfig(SQLConfig sql)
        {
            return Task.Run(() => Channel.UpdateOrAddSqlConfig(sql));
        }

    }
}
