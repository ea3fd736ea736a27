using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using System.Threading.Tasks;
using cytelor.ManagementContract;

namespace cytelor.Server.Management
{
    /// <summary>
    /// Server side of the management contract, hosted by the parent on WCFUris.ManagementServiceURI():
    /// company configurations in the registry, starting and stopping their children, and log lines
    /// and status changes pushed to subscribed clients.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.PerSession, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class ManagementService : IManagementService
    {
        private static readonly List<IManagementCallback> subscribers = new List<IManagementCallback>();

        static ManagementService()
        {
            // A client whose callback fails is dropped.
            ManagementExtensions.onError = callback =>
            {
                lock (subscribers)
                {
                    subscribers.Remove(callback);
                }
            };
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

        public bool Subscribe()
        {
            var callback = OperationContext.Current.GetCallbackChannel<IManagementCallback>();
            lock (subscribers)
            {
                if (!subscribers.Contains(callback))
                    subscribers.Add(callback);
            }
            return true;
        }

        public bool Unsubscribe()
        {
            var callback = OperationContext.Current.GetCallbackChannel<IManagementCallback>();
            lock (subscribers)
            {
                return subscribers.Remove(callback);
            }
        }

        public Task<List<SQLConfig>> GetSqlConfigurations()
        {
            var configs = RegistryHelper.CompanyRegistryFolders().Select(x => RegistryHelper.CreateSQLConfigFromRegistry(x, true)).ToList();
            foreach (var config in configs)
            {
                config.Status = cytelorStartUp.GetConfigStatus(config.Display);
            }
            return Task.FromResult(configs);
        }

        public void SetSqlConfigurations(List<SQLConfig> configs)
        {
            RegistryHelper.OverwriteConfigurations(configs);
        }

        public Task UpdateOrAddSqlConfig(SQLConfig sql)
        {
            return Task.Run(() => RegistryHelper.UpdateOrAddConfig(sql));
        }

        public Task DeleteConfig(string FolderName)
        {
            return Task.Run(() =>
            {
                RegistryHelper.RemoveConfig(FolderName);
                cytelorStartUp.RemoveConfigStatus(FolderName);
            });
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

        public Task StartSpecificServiceName(string configName)
        {
            return Task.Run(() => cytelorStartUp.StartSpecificServer(configName));
        }

        public Task StopSpecificServiceName(string configName)
        {
            return Task.Run(() => cytelorStartUp.StopSpecificServer(configName));
        }
    }
}
