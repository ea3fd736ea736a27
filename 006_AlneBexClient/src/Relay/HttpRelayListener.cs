using Common.Logging;
using Microsoft.ServiceBus;
using Nancy.Hosting.Wcf;
using AlneBex.Client.Azure;
using AlneBex.Client.Relay.KillSwitch;
using AlneBex.Client.Threading;
using AlneBex.ServiceModel.Azure;
using System;
using System.Diagnostics;
using System.Linq;
using System.ServiceModel.Description;
using System.ServiceModel.Web;
using System.Threading;
using System.Threading.Tasks;

namespace AlneBex.Client.Relay
{
    /// <summary>
    /// Hosts the Nancy service on an Azure relay endpoint from a background thread, restarts after
    /// close, fault or offline, and announces itself to other instances through the kill switch.
    /// </summary>
    public class HttpRelayListener : IHttpRelayListener
    {
        private readonly Func<ICancellationTokenSource> cancellationTokenSourceFactory;
        private readonly ILog logger;
        private readonly NancyWcfGenericService service;
        private readonly IHttpRelayClient client;
        private readonly IHttpKillSwitch killSwitch;
        private IAzureResources azureResources;
        private ICancellationTokenSource cancellationTokenSource;
        private bool isStarted = false;
        private Stopwatch initializeTime = new Stopwatch();
        private DateTime? lastStartDate = null;
        private Mutex listenerLock = new Mutex();
        private Thread listenerThread;
        /// <summary>
        /// Minimum gap in milliseconds between two start attempts; 30000 means a restart within 30
        /// seconds of the previous one sleeps 30 seconds first.
        /// </summary>
        private int retryTimeout = 30000;
        /// <summary>
        /// Guards isStarted, which is read from the listener thread, the status callbacks and
        /// IsRunning.
        /// </summary>
        private object sync = new object();

        public HttpRelayListener(
            Func<ICancellationTokenSource> cancellationTokenSourceFactory,
            NancyWcfGenericService service,
            ILoggerFactoryAdapter loggerFactory,
            IHttpRelayClient client,
            IHttpKillSwitch killSwitch)
        {
            this.cancellationTokenSourceFactory = cancellationTokenSourceFactory;
            this.service = service;
            this.client = client;
            this.killSwitch = killSwitch;
            logger = loggerFactory.GetLogger(GetType());
        }

        public bool IsRunning
        {
            get
            {
                lock (sync)
                {
                    return this.isStarted;
                }
            }
        }

        /// <summary>
        /// Must be called before Listen; InitializeListener dereferences azureResources without a
        /// null check.
        /// </summary>
        public void Initialize(IAzureResources azureResources)
        {
            this.azureResources = azureResources;
        }

        /// <summary>
        /// Repeat calls while a listener is running return at once; each start gets a fresh
        /// cancellation source, so an earlier Stop does not cancel it.
        /// </summary>
        public void Listen()
        {
            lock (sync)
            {
                if (isStarted)
                {
                    return;
                }
                isStarted = true;
                cancellationTokenSource = cancellationTokenSourceFactory();

                listenerThread = new Thread(new ThreadStart(() =>
                {
                    WebServiceHost host = null;
                    ConnectionStatusBehavior connectionStatusBehavior = null;
                    var lockTaken = false;

                    // Runs before the mutex wait so a rapid restart loop is throttled even when
                    // this thread then gives up.
                    EnforceRetryTimeout();
                    try
                    {
                        // The mutex is thread-affine and only one listener thread may own it; if
                        // another still holds it after 10 ms this thread exits without opening a
                        // host.
                        if (!listenerLock.WaitOne(10))
                        {
                            return;
                        }

                        lockTaken = true;
                        InitializeListener(out host, out connectionStatusBehavior);
                        ListenerThread_KeepAlive();
                    }
                    catch (Exception ex)
                    {
                        logger.Error("Unexpected Exception", ex);
                    }
                    finally
                    {
                        // Clearing isStarted here lets a later Listen start a new thread even when
                        // this one failed during initialization.
                        isStarted = false;
                        ListenerThread_Cleanup(host, connectionStatusBehavior);
                        if (lockTaken)
                            listenerLock.ReleaseMutex();
                    }
                }));

                listenerThread.Start();
            }
        }

        /// <summary>
        /// Blocks until the listener thread has left its keep-alive loop and closed the host.
        /// </summary>
        public void Stop()
        {
            cancellationTokenSource?.Cancel();
            if (listenerThread != null && listenerThread.IsAlive)
            {
                listenerThread.Join();
            }
            logger.Trace("HTTP-Relay: Stopped.");
        }

        private void ConnectionStatusBehavior_Offline(object sender, EventArgs e)
        {
            logger.Trace("HTTP-Relay Status: Offline");
            OnClosedFaultedOrOffline();
        }

        private void ConnectionStatusBehavior_Online(object sender, EventArgs e)
        {
            logger.Trace("HTTP-Relay Status: Online");
        }

        /// <summary>
        /// Sleeps the full timeout rather than the remainder, so a start 10 s after the last one
        /// waits 30 s, not 20 s.
        /// </summary>
        private void EnforceRetryTimeout()
        {
            if (lastStartDate.HasValue)
            {
                if (DateTime.Now.Subtract(lastStartDate.Value).TotalMilliseconds < retryTimeout)
                {
                    logger.Trace("Too many reconnection attempts...");
                    logger.Trace(string.Format("Will try to connect again in {0} seconds...", retryTimeout / 1000));
                    Thread.Sleep(retryTimeout);
                }
            }
            lastStartDate = DateTime.Now;
        }

        private void Host_Closed(object sender, EventArgs e)
        {
            logger.Trace("HTTP-Relay: Host closed");
            OnClosedFaultedOrOffline();
        }

        private void Host_Faulted(object sender, EventArgs e)
        {
            logger.Error("HTTP-Relay: Host faulted");
            OnClosedFaultedOrOffline();
        }

        /// <summary>
        /// Order matters: authenticate, build the endpoint from the first relay resource, attach
        /// status handlers, open the host, then send kill requests.
        /// </summary>
        private void InitializeListener(out WebServiceHost host, out ConnectionStatusBehavior connectionStatusBehavior)
        {
            initializeTime.Reset();
            initializeTime.Start();

            // Blocks on the async call because this runs on a dedicated thread with no
            // synchronization context.
            azureResources.AuthenticateAsync().GetAwaiter().GetResult();

            host = new WebServiceHost(service);
            var endpoint = host.AddServiceEndpoint(
                typeof(NancyWcfGenericService),
                new WebHttpRelayBinding { TransferMode = System.ServiceModel.TransferMode.Streamed },
                ServiceBusEnvironment.CreateServiceUri(
                    "https",
                    azureResources.RelayNamespace,
                    azureResources.RelayResources.First().ResourceName));

            endpoint.EndpointBehaviors.Add(new TransportClientEndpointBehavior(
                TokenProvider.CreateSharedAccessSignatureTokenProvider(azureResources.RelayResources.First().Token.TokenString)));

            connectionStatusBehavior = new ConnectionStatusBehavior();
            connectionStatusBehavior.Online += ConnectionStatusBehavior_Online;
            connectionStatusBehavior.Offline += ConnectionStatusBehavior_Offline;
            host.Faulted += Host_Faulted;
            host.Closed += Host_Closed;
            endpoint.EndpointBehaviors.Add(connectionStatusBehavior);

            host.Open();

            client.Initialize(azureResources);
            // Sends ListenerCount + 1 kill requests, e.g. 3 for a count of 2, each carrying this
            // instance's id so the receiving kill switch ignores its own; the posts are not
            // awaited.
            for (int i = 0; i <= azureResources.RelayResources.First().ListenerCount; i++)
            {
                client.PostAsync<string>(new ServiceModel.Http.Requests.KillRequest { Initiator = killSwitch.Me }, null);
            }

            initializeTime.Stop();
            logger.Trace($"Relay Initialized: [{initializeTime.ElapsedMilliseconds}ms]");
        }

        /// <summary>
        /// Host is closed before its handlers are detached, so Host_Closed still fires and can
        /// start a restart unless cancellation was already requested.
        /// </summary>
        private void ListenerThread_Cleanup(WebServiceHost host, ConnectionStatusBehavior connectionStatusBehavior)
        {
            if (host != null)
            {
                CloseHost(host);
                host.Closed -= Host_Closed;
                host.Faulted -= Host_Faulted;
                host = null;
            }
            if (connectionStatusBehavior != null)
            {
                connectionStatusBehavior.Online -= ConnectionStatusBehavior_Online;
                connectionStatusBehavior.Offline -= ConnectionStatusBehavior_Offline;
                connectionStatusBehavior = null;
            }
        }

        /// <summary>
        /// Exceptions from Close are swallowed so cleanup can still detach handlers and release the
        /// mutex.
        /// </summary>
        private static void CloseHost(WebServiceHost host)
        {
            try
            {
                host.Close();
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Polls once per second until Stop cancels or a close, fault or offline event clears
        /// isStarted.
        /// </summary>
        private void ListenerThread_KeepAlive()
        {
            while (true)
            {
                if (cancellationTokenSource.IsCancellationRequested)
                {
                    break;
                }
                lock (sync)
                {
                    if (!isStarted)
                    {
                        break;
                    }
                }

                Thread.Sleep(1000);
                Thread.Yield();
            }
        }

        /// <summary>
        /// A restart is skipped once Stop has cancelled, so a deliberate shutdown does not bring
        /// the listener back.
        /// </summary>
        private void OnClosedFaultedOrOffline()
        {
            lock (sync)
            {
                isStarted = false;
            }
            if (!(cancellationTokenSource?.IsCancellationRequested ?? false))
            {
                BeginRestart();
            }
        }

        /// <summary>
        /// Runs on the thread pool because Stop joins the listener thread, and this may be called
        /// from that thread's own cleanup.
        /// </summary>
        private void BeginRestart()
        {
            Task.Run(() =>
            {
                Stop();
                Listen();
            });
        }
    }
}
