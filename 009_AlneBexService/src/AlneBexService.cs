using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceProcess;
using System.Threading;
using System.Threading.Tasks;
using Common.Logging;
using Ninject;
using AlneBex.Bootstrapper;
using AlneBex.Client.Authentication;
using AlneBex.Client.Queue;
using AlneBex.Client.Relay;
using AlneBex.Client.Initialization;
using AlneBex.Client.Azure;
using AlneBex.Client.Configuration;
using AlneBex.Client.Transport;
using LinqLayer;
using AlneBex.Client.Relay.KillSwitch;
using System.Net;
using ServiceRegistryHelper;
using System.Diagnostics;
using AlneBex.ServiceModel;

namespace AlneBex.Service
{
    /// <summary>
    /// Windows service that signs the company in, starts the relay, transport and queue listeners,
    /// then starts plug-in modules. A kill-switch message stops it.
    /// </summary>
    public class AlneBexService : ServiceBase
    {
        private IAuthenticationCache authCache;
        private IKernel kernel;
        private IHttpRelayListener listener;
        private IServiceBusQueue queue;
        private ITransportListener transportListener;
        private ILog logger;
        private IHttpKillSwitch killSwitch;
        private bool shouldRun;
        private bool booted;
        private System.ComponentModel.IContainer components;
        private List<OTXModuleInitializer> initializers = new List<OTXModuleInitializer>();

        public AlneBexService()
        {
            InitializeComponent();
        }

        public void InitOnce()
        {
            // RunOTX calls this again on every retry. The flag makes sure the kernel is built only
            // once and the kill-switch handler is subscribed only once.
            if (!booted)
            {
                booted = true;
                kernel = AlneBexBootstrapper.Initialize();
                listener = kernel.Get<IHttpRelayListener>();
                queue = kernel.Get<IServiceBusQueue>();
                authCache = kernel.Get<IAuthenticationCache>();
                transportListener = kernel.Get<ITransportListener>();

                logger = kernel.Get<ILoggerFactoryAdapter>().GetLogger(GetType());

                killSwitch = kernel.Get<IHttpKillSwitch>();
                killSwitch.KillEvent += new KillEventHandler(this.KillEvent);

                Utility.SetupLogger();
                Utility.DisableUI = true;
            }
        }

        protected override void OnStart(string[] args)
        {
            shouldRun = true;

            // Startup runs on a background task so OnStart returns at once. Sign-in and Azure
            // failures go to the retry loop instead of failing the service start.
            Task.Run(() => RunOTX());
        }

        private void RunOTX()
        {
            InitOnce();

            try
            {
                logger.Debug("[SERVICE] Starting OTX...");
                try
                {
                    // This config dump is only for diagnostics. The empty catch keeps a missing or
                    // unreadable registry from blocking startup. The alphabetically first company
                    // folder is used.
                    string registryCompanyPath = ServiceRegistryHelper.RegistryHelper.CompanyRegistryFolders().OrderBy(x => x).FirstOrDefault();
                    logger.Debug("Outputting OTX Config:\r\n" + RegistryHelper.GetConfigValues(registryCompanyPath));
                }
                catch (Exception)
                {
                }

                // Each call builds and initializes its own resources, repeating the company lookup
                // and auth-client fetch.
                listener.Initialize(GetAzureResources());
                queue.Initialize(GetAzureResources());
                transportListener.Initialize(GetAzureResources());

                // Handlers are registered before Listen and Start, so no message arrives with
                // nothing registered to receive it.
                RegisterQueueHandlers();
                RegisterTransportMessageHandlers();

                // This is process-wide and set before the first listener connects.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                listener.Listen();
                transportListener.Listen();
                queue.Start();

                // Modules start only once messaging is up. Any failure above reruns the whole
                // sequence.
                InitializeModules();
            }
            catch (Exception ex)
            {
                // Retries every 10 seconds with no limit until OnStop clears shouldRun. Each retry
                // runs on a fresh task rather than as recursion on this thread.
                logger.Fatal("[SERVICE] Startup Failed! Unexpected Exception Thrown.", ex);

                // Give it 10 seconds and try again...
                // This allows time for Azure to fix if there was an odd error
                Thread.Sleep(10 * 1000);
                if (shouldRun)
                {
                    Task.Run(() => RunOTX());
                }
            }
        }

        protected override void OnStop()
        {
            // Cleared first so a pending retry does not start the service again after the stop.
            shouldRun = false;

            // OnStop can run before startup has resolved these, so each one may still be null.
            if (listener != null)
            {
                listener.Stop();
            }

            if (transportListener != null)
            {
                transportListener.Stop();
            }

            if (queue != null)
            {
                queue.Stop();
            }

            // Modules are stopped after the listeners, so no new message reaches a module that is
            // shutting down.
            UninitializeModules();

            if (logger != null)
            {
                logger.Debug("[SERVICE] Stopped.");
            }
        }

        /// <summary>
        /// Blocks the calling thread until the auth client is available.
        /// </summary>
        private IAuthClient GetAuthClient()
        {
            // The GetAwaiter().GetResult() is equal to a "await calling.Async();"
            // however, we are not allowed to await in the Main
            return authCache.GetClientAsync(GetCompanyConfiguration()).GetAwaiter().GetResult();
        }

        private IAzureResources GetAzureResources()
        {
            var resources = kernel.Get<IAzureResources>();
            resources.Initialize(GetAuthClient());
            return resources;
        }

        private ICompanyConfiguration GetCompanyConfiguration()
        {
            var config = kernel.Get<ICompanyConfiguration>();

            // The company ID is read from the prodCode column of the row with fldCompanyID = 0.
            config.CId = ScalarConnection.DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0").ToString();
            config.CompanyName = MyCompany.get_Cache(0).MyCompany1.CompanyName;
            return config;
        }

        private void InitializeModules()
        {
            // Only assemblies already loaded are scanned, and the base class is excluded. A type
            // that fails to load makes GetTypes throw, which sends startup into the retry path.
            Type[] typelist = ClientTypes().Where(type => type.IsClass && type != typeof(object) && type != typeof(OTXModuleInitializer) && typeof(OTXModuleInitializer).IsAssignableFrom(type)).ToArray();
            // Types are resolved through the kernel so their constructor dependencies are
            // injected. They are kept so they can be uninitialized on stop.
            initializers.AddRange(typelist.Select(x => kernel.Get(x) as OTXModuleInitializer));
            // Tasks are not awaited, so a module that fails does not trigger the startup retry.
            initializers.ForEach(module =>
                Task.Run(() =>
                    module.Initialize()
                )
            );
        }

        /// <summary>
        /// The types of the loaded assemblies that can hold handlers and modules: AlneBex.Client's
        /// and those of the assemblies referencing it. Others, such as LinqLayer with its WPF
        /// screens that Mono cannot load, are not scanned.
        /// </summary>
        private static IEnumerable<Type> ClientTypes()
        {
            var client = typeof(OTXModuleInitializer).Assembly;
            return AppDomain.CurrentDomain.GetAssemblies()
                .Where(assembly => assembly == client || assembly.GetReferencedAssemblies().Any(name => name.Name == client.GetName().Name))
                .SelectMany(assembly => assembly.GetTypes());
        }

        private void RegisterQueueHandlers()
        {
            Type[] typelist = ClientTypes().Where(type => type.IsClass && type != typeof(object) && typeof(IBrokeredMessageHandler).IsAssignableFrom(type)).ToArray();
            foreach (Type type in typelist)
            {
                queue.Register(kernel.Get(type) as IBrokeredMessageHandler);
            }
        }
        private void RegisterTransportMessageHandlers()
        {
            Type[] typelist = ClientTypes().Where(type => type.IsClass && type != typeof(object) && typeof(ITransportMessageHandler).IsAssignableFrom(type)).ToArray();
            foreach (Type type in typelist)
            {
                transportListener.Register(kernel.Get(type) as ITransportMessageHandler);
            }
        }

        private void UninitializeModules()
        {
            // Waits at most 30 seconds in total. Modules still running after that are not waited
            // for. The list is cleared so the next start builds it again.
            Task.WaitAll(initializers.Select(module => Task.Run(() => module.Uninitialize())).ToArray(), TimeSpan.FromSeconds(30)); ;
            initializers.Clear();
        }

        /// <summary>
        /// isFatal is true when the runtime is terminating the process.
        /// </summary>
        public void UnhandledException(object exceptionObject, bool isFatal)
        {
            if (isFatal)
            {
                logger.Fatal("[FATAL] Unhandled Exception", exceptionObject as Exception);
            }
            else
            {
                logger.Error("Unhandled Exception", exceptionObject as Exception);
            }

        }


        /// <summary>
        /// Our Kill Event handler function
        /// </summary>
        /// <param name="initiator">Initiator responsible for event</param>
        private void KillEvent(Guid initiator)
        {
            logger.Error(string.Concat("Message received to shut down from ", initiator, ". This can occur when more than one service is running for an account. Please ensure there is only 1 pelrinor service running per account."));
            // Stop runs OnStop, which clears shouldRun so no retry starts.
            Stop();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            this.ServiceName = "PelriNor Exchange Service";
        }
    }
}
