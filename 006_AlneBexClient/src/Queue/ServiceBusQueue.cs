using Common.Logging;
using Microsoft.ServiceBus;
using Microsoft.ServiceBus.Messaging;
using Microsoft.Practices.TransientFaultHandling;
using Microsoft.Practices.EnterpriseLibrary.WindowsAzure.TransientFaultHandling.ServiceBus;
using AlneBex.Client.Azure;
using AlneBex.Client.Threading;
using AlneBex.ServiceModel.Azure;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;

namespace AlneBex.Client.Queue
{
    /// <summary>
    /// Receives queue messages on a background thread, passes each to the registered handlers in
    /// order, and restarts the pump whenever it exits without cancellation.
    /// </summary>
    public class ServiceBusQueue : IServiceBusQueue
    {
        private readonly Func<ICancellationTokenSource> cancellationTokenSourceFactory;
        private readonly ILog logger;
        private readonly List<IBrokeredMessageHandler> handlers = new List<IBrokeredMessageHandler>();
        private readonly Stopwatch initializeTime = new Stopwatch();
        private readonly int retryTimeout = 30000;
        private readonly object sync = new object();
        private IAzureResources azureResources;
        private ICancellationTokenSource cancellationTokenSource;
        private bool isStarted = false;
        /// <summary>
        /// Ensures only one pump thread talks to the queue; a new pump exits if the previous one
        /// still holds it after 10 ms.
        /// </summary>
        private Mutex queueLock = new Mutex();
        private DateTime? lastStartDate = null;
        private Thread messagePump;
        private QueueClient queueClient;
        private MessagingFactory messagingFactory;

        public ServiceBusQueue(
            Func<ICancellationTokenSource> cancellationTokenSourceFactory,
            ILoggerFactoryAdapter loggerFactory)
        {
            this.cancellationTokenSourceFactory = cancellationTokenSourceFactory;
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

        public void Initialize(IAzureResources azureResources)
        {
            this.azureResources = azureResources;
        }

        /// <summary>
        /// Handlers are tried in registration order; add them before Start, since the list is
        /// enumerated unlocked by the pump.
        /// </summary>
        public IServiceBusQueue Register(IBrokeredMessageHandler handler)
        {
            this.handlers.Add(handler);
            logger.Trace($"ServiceBus Queue - Handler Added: {handler.GetType().ToString()}");
            return this;
        }

        /// <summary>
        /// Reopens the client when it is missing or closed, so sending also works before Start.
        /// </summary>
        public async Task SendAsync(BrokeredMessage message)
        {
            if (this.queueClient?.IsClosed ?? true)
            {
                await CreateNewQueueClientAsync();
            }
            await this.queueClient.SendAsync(message);
            logger.Trace($"ServiceBus Queue - Message Sent: {message.Label}");
        }

        /// <summary>
        /// isStarted is set only after the thread starts, still inside the lock, so a second Start
        /// cannot slip in between.
        /// </summary>
        public void Start()
        {
            lock (sync)
            {
                if (isStarted)
                {
                    return;
                }

                cancellationTokenSource = cancellationTokenSourceFactory();
                messagePump = new Thread(new ThreadStart(() =>
                {
                    // Unlike the relay listener, the mutex wait comes first, so a thread that
                    // loses it skips the retry delay.
                    if (!queueLock.WaitOne(10))
                    {
                        return;
                    }

                    EnforceRetryTimeout();
                    try
                    {
                        initializeTime.Reset();
                        initializeTime.Start();

                        if (!TryCreateNewQueueClient())
                        {
                            // Leaving here still runs the finally block, which schedules a
                            // restart, so creation failures are retried after the retry timeout.
                            return;
                        }

                        initializeTime.Stop();
                        logger.Trace($"ServiceBus Queue: Initialized [{initializeTime.ElapsedMilliseconds}ms]");

                        MessageLoop();
                    }
                    catch (Exception ex)
                    {
                        logger.Debug($"ServiceBus Queue - Error: Unexpected Exception", ex);
                    }
                    finally
                    {
                        CloseQueueClient();

                        lock (sync)
                        {
                            isStarted = false;
                        }
                        // Released on the pump thread, which owns it; a Mutex must be released by
                        // the thread that acquired it.
                        queueLock.ReleaseMutex();

                        // Any exit without a Stop, including a loop break on error, causes another
                        // start through BeginRestart.
                        if (!cancellationTokenSource.IsCancellationRequested)
                        {
                            BeginRestart();
                        }
                    }
                }));

                messagePump.Start();
                isStarted = true;
            }
        }

        /// <summary>
        /// Errors from Close are suppressed so they cannot escape the finally block; on an
        /// unexpected error the factory is aborted.
        /// </summary>
        private void CloseQueueClient()
        {
            try
            {
                if (!this.queueClient?.IsClosed ?? false)
                {
                    this.queueClient?.Close();
                }
                if (!this.messagingFactory?.IsClosed ?? false)
                {
                    this.messagingFactory?.Close();
                }
            }
            catch (UnauthorizedAccessException) { }
            catch (Exception ex)
            {
                logger.Debug($"ServiceBus Queue - Error: Close Failed", ex);
                this.messagingFactory?.Abort();
            }
        }

        private void BeginRestart()
        {
            Task.Run(() =>
            {
                this.Stop();
                this.Start();
            });
        }

        /// <summary>
        /// A no-op when not started; otherwise cancels and waits for the pump to finish.
        /// </summary>
        public void Stop()
        {
            bool isStarted = false;
            lock (this.sync)
            {
                isStarted = this.isStarted;
            }
            if (isStarted)
            {
                this.cancellationTokenSource?.Cancel();
                this.messagePump?.Join();
                this.messagePump = null;
                logger.Trace("ServiceBus Queue: Stopped");
            }
        }

        private async Task CreateNewQueueClientAsync()
        {
            if (!azureResources.IsAuthenticated)
            {
                await azureResources.AuthenticateAsync();
            }

            // Takes the first queue resource; a missing one yields null and the token access
            // throws.
            var resource = azureResources.ServiceBusResources.FirstOrDefault(x => x.Type == ResourceType.Queue);
            // Namespace-level URI with an empty path; the queue name is supplied to
            // CreateQueueClient instead.
            var factory = MessagingFactory.Create(
                ServiceBusEnvironment.CreateServiceUri("sb", azureResources.ServiceBusNamespace, string.Empty),
                TokenProvider.CreateSharedAccessSignatureTokenProvider(resource.Token.TokenString));
            CloseQueueClient();
            messagingFactory = factory;
            queueClient = factory.CreateQueueClient(resource.ResourceName);
        }

        /// <summary>
        /// After a start within 30 seconds of the last, sleeps the full 30 seconds.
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

        private void MessageLoop()
        {
            logger.Trace("ServiceBus Queue: Started");
            // Transient Service Bus errors during receive are retried with exponential backoff
            // before surfacing.
            var retryPolicy = new RetryPolicy<ServiceBusTransientErrorDetectionStrategy>(RetryStrategy.DefaultExponential);
            while (!cancellationTokenSource.IsCancellationRequested)
            {
                try
                {
                    BrokeredMessage message = null;
                    retryPolicy.ExecuteAction(() =>
                    {
                        // Re-authenticates inside the retried action so expired credentials also
                        // refresh the queue client before receiving.
                        if (!azureResources.IsAuthenticated)
                        {
                            azureResources.AuthenticateAsync().GetAwaiter().GetResult();
                            TryCreateNewQueueClient();
                        }

                        // One-second timeout keeps the loop checking cancellation about once a
                        // second; a null result means no message arrived.
                        message = queueClient.Receive(TimeSpan.FromSeconds(1));
                    });

                    if (message != null)
                    {
                        var wrapped = new BrokeredWrapper(message);
                        logger.Trace($"ServiceBus Queue - Message Received: {wrapped.Label}");

                        // The first handler returning true completes the message; if none does, it
                        // is left uncompleted.
                        foreach (var handler in handlers)
                        {
                            if (handler.Handle(wrapped))
                            {
                                logger.Trace($"ServiceBus Queue - Message Handled: {wrapped.Label}");
                                message.Complete();
                                break;
                            }
                        }
                    }
                }
                catch (UnauthorizedAccessException accessException)
                {
                    logger.Error($"ServiceBus Queue - Error: Unauthorized Access", accessException);
                    // Any surfaced error ends the loop, and the pump's finally block then restarts
                    // it.
                    break;
                }
                catch (Exception ex)
                {
                    logger.Error($"ServiceBus Queue - Error: Unexpected Exception", ex);
                    break;
                }
            }
        }

        private bool TryCreateNewQueueClient()
        {
            try
            {
                CreateNewQueueClientAsync().GetAwaiter().GetResult();
            }
            catch (Exception ex)
            {
                logger.Error($"ServiceBus Queue - Error: Unexpected Exception", ex);
                return false;
            }

            logger.Trace("ServiceBus Queue: Queue Client Created!");
            return true;
        }
    }
}
