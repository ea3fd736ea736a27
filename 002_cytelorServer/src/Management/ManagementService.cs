using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using cytelor.ManagementContract;

namespace cytelor.Server.Management
{
    /// <summary>
    /// Server side of the management contract, hosted by the parent on WCFUris.ManagementServiceURI():
    /// company configurations in the registry, starting and stopping their children, and log lines
    /// and status changes pushed to subscribed clients. It serves IManagementService's wire form
    /// (ISyncManagementService), whose Task-returning operations Mono's WCF cannot serve.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.PerSession, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class ManagementService : ISyncManagementService
    {
        private static readonly List<IManagementCallback> subscribers = new List<IManagementCallback>();

        static ManagementService()
        {
            // A client whose callback fails is dropped.
            ManagementExtensions.onError = callback => Remove(callback);
        }

        public static void StatusChanged(string name, ConfigStatus status)
        {
            foreach (var callback in Subscribers())
            {
                callback.CallbackSafe(x => x.StatusChanged(name, status));
            }
        }

        public static void Log(string message, string error)
        {
            foreach (var callback in Subscribers())
            {
                callback.CallbackSafe(x => x.Log(message, error));
            }
        }

        private static List<IManagementCallback> Subscribers()
        {
            lock (subscribers)
            {
                return subscribers.ToList();
            }
        }

        // Callbacks are matched by reference: Mono's callback proxies are not Equal even to
        // themselves.
        private static bool Remove(IManagementCallback callback)
        {
            lock (subscribers)
            {
                return subscribers.RemoveAll(x => ReferenceEquals(x, callback)) > 0;
            }
        }

        // This session's callback channel, kept for Unsubscribe: Mono hands out a new proxy on each
        // GetCallbackChannel.
        private IManagementCallback callback;

        public bool Subscribe()
        {
            callback = callback ?? OperationContext.Current.GetCallbackChannel<IManagementCallback>();
            lock (subscribers)
            {
                if (!subscribers.Any(x => ReferenceEquals(x, callback)))
                    subscribers.Add(callback);
            }
            return true;
        }

        public bool Unsubscribe()
        {
            return Remove(callback);
        }

        public List<SQLConfig> GetSqlConfigurations()
        {
            var configs = RegistryHelper.CompanyRegistryFolders().Select(x => RegistryHelper.CreateSQLConfigFromRegistry(x, true)).ToList();
            foreach (var config in configs)
            {
                config.Status = cytelorStartUp.GetConfigStatus(config.Display);
            }
            return configs;
        }

        public void SetSqlConfigurations(List<SQLConfig> configs)
        {
            RegistryHelper.OverwriteConfigurations(configs);
        }

        public void UpdateOrAddSqlConfig(SQLConfig sql)
        {
            RegistryHelper.UpdateOrAddConfig(sql);
        }

        public void DeleteConfig(string FolderName)
        {
            RegistryHelper.RemoveConfig(FolderName);
            cytelorStartUp.RemoveConfigStatus(FolderName);
        }

        public void StartService()
        {
            cytelorStartUp.StartAllServices();
        }

        public void StopService()
        {
            cytelorStartUp.StopAllServices();
        }

        public void RestartService()
        {
            cytelorStartUp.RestartAllServices();
        }

        public ConfigStatus GetConfigStatus(string Name)
        {
            return cytelorStartUp.GetConfigStatus(Name);
        }

        public string GetConfigName(string server, string instance, string database)
        {
            return cytelorStartUp.FindRegFolderFor(server, instance, database)?.Display;
        }

        public void StartSpecificServiceName(string configName)
        {
            cytelorStartUp.StartSpecificServer(configName);
        }

        public void StopSpecificServiceName(string configName)
        {
            cytelorStartUp.StopSpecificServer(configName);
        }
    }
}
