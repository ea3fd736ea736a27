using Common.Logging;
using Microsoft.Azure.Relay;
using Microsoft.ServiceBus;
using AlneBex.Client.Azure;
using AlneBex.Client.Threading;
using AlneBex.Client.Tcp;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.ToClient;
using AlneBex.ServiceModel.Transport.ToService;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using System.Threading.Tasks;

namespace AlneBex.Client.Transport
{
    public class TransportListener : ITransportListener, ITransportQueue
    {
        private readonly BinaryFormatter formatter = new BinaryFormatter { Binder = new TransportMessageBinder() };
        private readonly Func<ICancellationTokenSource> cancellationTokenSourceFactory;
        private readonly Stopwatch initializeTime = new Stopwatch();
        private readonly ILog logger;
        private readonly Mutex listenerLock = new Mutex();
        private readonly int retryTimeout = 30000;

        private readonly object sync = new object();

        private readonly Func<ITransportConnection> transportConnectionFactory;

        private IAzureResources azureResources;
        private ICancellationTokenSource cancellationTokenSource;

        private bool isStarted;

        private DateTime? lastStartDate;

        private Thread listenerThread;

        private List<ITransportConnection> transportConnections = new List<ITransportConnection>();

        private List<ITransportMessageHandler> transportMessageHandlers = new List<ITransportMessageHandler>();

        /// <summary>
        /// Creates an instance of TransportListener.
        /// </summary>
        /// <param name="cancellationTokenSourceFactory">The cancellation token source factory.</param>
        /// <param name="transportConnectionFactory">The transport connection factory.</param>
        /// <param name="loggerFactory">The logger factory adapter instance.</param>
        public TransportListener(Func<ICancellationTokenSource> cancellationTokenSourceFactory,
            Func<ITransportConnection> transportConnectionFactory,
            ILoggerFactoryAdapter loggerFactory)
        {
            this.cancellationTokenSourceFactory = cancellationTokenSourceFactory;
            this.transportConnectionFactory = transportConnectionFactory;
            logger = loggerFactory.GetLogger(GetType());
        }

        /// <summary>
        /// Gets whether the transport listener is running.
        /// </summary>
        public bool IsRunning
        {
            get
            {
                lock (sync)
                {
                    return isStarted;
                }
            }
        }

        /// <summary>
        /// Occurs when the transport listener handles a message.
        /// </summary>
        public event EventHandler<TransportMessageReceivedEventArgs> MessageReceived;

        /// <summary>
        /// Instructs the transport connections to write the message to the connected consumer.
        /// </summary>
        /// <param name="message">The message to queue.</param>
        public void EnqueueMessage(TransportMessage message)
        {
            lock (sync)
            {
                var acknowledged = transportConnections.Where(x => x.Connected && x.Acknowledged);

                // Queue the message to the acknowledgment type requested...
                foreach (var conn in acknowledged.ToList())
                    if (message.To == TransportClientType.None)
                    {
                        conn.Enqueue(message);
                    }
                    else if ((message.To & conn.Acknowledgement.ClientType) == conn.Acknowledgement.ClientType)
                    {
                        if (message.RespondBackTo == conn.Acknowledgement.ClientIdentifier ||
                            message.RespondBackTo == Guid.Empty)
                            conn.Enqueue(message);
                    }
            }
        }

        /// <summary>
        /// Broadcasts a message to all transport message handlers...
        /// </summary>
        /// <param name="message">The message to handle.</param>
        public void SendMessageToRegisteredTransportMessageHandlers(TransportMessage message)
        {
            lock (sync)
            {
                foreach (var handler in transportMessageHandlers)
                    if (handler.Handle(message, this))
                        break;
            }
        }

        /// <summary>
        /// Initializes the instance of TransportListener.
        /// </summary>
        /// <param name="azureResources">The azure resources.</param>
        public void Initialize(IAzureResources azureResources)
        {
            this.azureResources = azureResources;
        }

        /// <summary>
        /// Sets the transport listener to begin listening for connections.
        /// </summary>
        public void Listen()
        {
            lock (sync)
            {
                if (isStarted)
                    return;

                isStarted = true;

                cancellationTokenSource = cancellationTokenSourceFactory();

                // Clear and dispose the existing transport connections...
                ClearAllTransportConnections();

                listenerThread = new Thread(() =>
                {
                    EnforceRetryTimeout();

                    var listeners = default(HybridConnectionListener[]);
                    var lockTaken = false;

                    try
                    {
                        if (!listenerLock.WaitOne(10))
                        {
                            return;
                        }

                        lockTaken = true;

                        // Connect the listener...
                        listeners = InitializeListeners();

                        // Begin the socket loop...
                        ListenerThread_DoWork();
                    }
                    catch (Exception e)
                    {
                        logger.Error("Unexpected Exception", e);
                    }
                    finally
                    {
                        isStarted = false;

                        if (listeners != null)
                        {
                            foreach (var listener in listeners)
                            {
                                CloseAndUnsubscribeFromListener(listener);
                            }
                        }

                        if (lockTaken)
                            listenerLock.ReleaseMutex();
                    }
                });

                listenerThread.Start();
            }
        }

        private void CloseAndUnsubscribeFromListener(HybridConnectionListener listener)
        {
            try
            {
                listener.CloseAsync().GetAwaiter().GetResult();
            }
            catch (RelayException)
            {
            }
            catch (TaskCanceledException)
            {
            }
            finally
            {
                // Unsubscribe the event handlers...
                listener.Connecting -= Listener_Connecting;
                listener.Offline -= Listener_Offline;
                listener.Online -= Listener_Online;
            }
        }

        private void ClearAllTransportConnections()
        {
            foreach (var conn in transportConnections)
            {
                CloseAndDisposeConnection(conn);
            }

            transportConnections.Clear();
        }

        private static void CloseAndDisposeConnection(ITransportConnection connection)
        {
            try
            {
                connection.Close();
            }
            catch (Exception)
            {
            }
            finally
            {
                connection.Dispose();
            }
        }

        /// <summary>
        /// Registers a transport message handler.
        /// </summary>
        /// <param name="handler">The handler to register.</param>
        public void Register(ITransportMessageHandler handler)
        {
            transportMessageHandlers.Add(handler);
        }

        /// <summary>
        /// Registers transport message handlers.
        /// </summary>
        /// <param name="handlers">The handlers to register.</param>
        public void Register(IEnumerable<ITransportMessageHandler> handlers)
        {
            transportMessageHandlers.AddRange(handlers);
        }

        /// <summary>
        /// Instructs the transport listener to stop listening for connections.
        /// </summary>
        public void Stop()
        {
            var started = false;

            lock (sync)
            {
                started = isStarted;
            }

            if (started)
            {
                cancellationTokenSource?.Cancel();
                listenerThread?.Join();
                logger.Trace("Transport Listener: Stopped");
            }
        }

        private static void NotifyClientConnected(ITransportConnection connectedClient, ITransportConnection conn)
        {
            conn.Enqueue(new TransportMessage<TransportClientConnected>
            {
                Message = new TransportClientConnected
                {
                    ClientAck = connectedClient.Acknowledgement
                }
            });
        }

        private void BeginAcceptLoop(HybridConnectionListener listener)
        {
            Task.Run(async () =>
            {
                while (isStarted && !cancellationTokenSource.IsCancellationRequested)
                {
                    try
                    {
                        var stream = await listener.AcceptConnectionAsync();

                        lock (sync)
                        {
                            if (stream == null)
                                continue;

                            var conn = transportConnectionFactory();

                            conn.Initialize(stream);

                            transportConnections.Add(conn);

                            logger.Trace("Transport-Listener: Client connected.");
                        }
                    }
                    catch (Exception e)
                    {
                        logger.Error("Transport-Listener: Unexpected Exception", e);
                    }
                }
            });
        }

        private void DoTransport(ITransportConnection conn)
        {
            if (conn.Connected)
            {
                conn.Read();

                // Handled on this thread, which holds sync: a packet routed on to other clients
                // takes sync again in EnqueueMessage, which a pool thread waited on here could not.
                while (conn.HasUnreadPackets)
                {
                    HandlePacket(conn, conn.Dequeue());
                }
                conn.Write();
            }
            else
            {
                transportConnections.Remove(conn);
                NotifyDisconnect(conn);
            }
        }

        private void EnforceRetryTimeout()
        {
            if (lastStartDate != null)
                if (DateTime.Now.Subtract(lastStartDate.Value).TotalMilliseconds < retryTimeout)
                {
                    logger.Trace("Too many reconnection attempts...");
                    logger.Trace($"Will try to connect again in {retryTimeout/1000} seconds...");
                    Thread.Sleep(retryTimeout);
                }
            lastStartDate = DateTime.Now;
        }

        private void HandleOTXMessage(TransportMessage message, ITransportConnection conn)
        {
            // Handle the ping messages...
            if (message.MessageLabel == "PING")
            {
                conn.Enqueue(new TransportMessage {MessageLabel = "PONG"});
                return;
            }

            // Handle service messages...
            foreach (var transportMessageHandler in transportMessageHandlers)
                if (transportMessageHandler.Handle(message, this))
                    break;
        }

        private void HandlePacket(ITransportConnection conn, IPacket packet)
        {
            using (var stream = new MemoryStream(packet.Bytes.Skip(8).ToArray()))
            {
                var transportMessage = default(TransportMessage);
                try
                {
                    transportMessage = formatter.Deserialize(stream) as TransportMessage;
                }
                catch (SerializationException)
                {
                }

                if (transportMessage == null || conn.Acknowledged == false &&
                    transportMessage.MessageLabel != "Transport.Ack")
                {
                    logger.Warn("Transport-Listener: Received Erroneous Transport Message - " +
                                (transportMessage?.MessageLabel ?? "(nil)"));
                    transportConnections.Remove(conn);
                    conn.Close();
                    return;
                }
                logger.Trace("Transport-Listener: Message Received - " + transportMessage.MessageLabel);
                if (transportMessage.MessageLabel != "Transport.Ack")
                {
                    MessageReceived?.Invoke(this, new TransportMessageReceivedEventArgs(transportMessage));

                    if (transportMessage.To == TransportClientType.Service)
                    {
                        HandleOTXMessage(transportMessage, conn);
                    }
                    else
                    {
                        EnqueueMessage(transportMessage);
                    }
                }
                else
                {
                    ListTransportClients(conn);

                    conn.Acknowledgement = (transportMessage as TransportMessage<TransportAck>).Message;

                    var others = transportConnections.Where(acknowledged =>
                        acknowledged != conn && acknowledged.Connected && acknowledged.Acknowledged
                    ).ToList();

                    others
                        .ForEach(acknowledged => { NotifyClientConnected(conn, acknowledged); });
                }
            }
        }

        private HybridConnectionListener[] InitializeListeners()
        {
            initializeTime.Reset();
            initializeTime.Start();

            azureResources.AuthenticateAsync().GetAwaiter().GetResult();

            var index = 0;

            var listeners = new HybridConnectionListener[azureResources.HybridConnectionResources.Count];

            foreach (var hybridConnectionResource in azureResources.HybridConnectionResources)
            {
                var tokenProvider =
                    Microsoft.Azure.Relay.TokenProvider.CreateSharedAccessSignatureTokenProvider(hybridConnectionResource.Token.TokenString);

                var listener = new HybridConnectionListener(
                    ServiceBusEnvironment.CreateServiceUri("sb", azureResources.RelayNamespace,
                        hybridConnectionResource.ResourceName), tokenProvider);

                listener.Connecting += Listener_Connecting;
                listener.Offline += Listener_Offline;
                listener.Online += Listener_Online;

                listener.OpenAsync().GetAwaiter().GetResult();

                logger.Trace("Transport-Listener " + hybridConnectionResource.ResourceName +
                             ": Listening for clients...");

                BeginAcceptLoop(listener);

                listeners[index++] = listener;
            }

            initializeTime.Stop();
            logger.Trace($"Transport-Listener Initialize Time: {initializeTime.ElapsedMilliseconds}ms");

            return listeners;
        }

        private void Listener_Connecting(object sender, EventArgs e)
        {
            logger.Trace("Transport-Listener: Listener connecting...");
            if (!cancellationTokenSource.IsCancellationRequested && !azureResources.IsAuthenticated)
                BeginRestart();
        }

        private void BeginRestart()
        {
            Task.Run(() =>
            {
                Stop();
                Listen();
            });
        }

        private void Listener_Offline(object sender, EventArgs e)
        {
            logger.Trace("Transport-Listener: Listener offline...");
            if (!cancellationTokenSource.IsCancellationRequested && !azureResources.IsAuthenticated)
                BeginRestart();
        }

        private void Listener_Online(object sender, EventArgs e)
        {
            logger.Trace("Transport-Listener: Listener online...");
        }

        private void ListenerThread_DoWork()
        {
            while (true)
            {
                if (cancellationTokenSource.IsCancellationRequested)
                    break;

                lock (sync)
                {
                    if (isStarted == false)
                    {
                        break;
                    }

                    foreach (var conn in transportConnections.ToList())
                        DoTransport(conn);
                }

                Thread.Sleep(1000);
            }
        }

        private void ListTransportClients(ITransportConnection conn)
        {
            var acks = transportConnections
                .Where(c => c.Connected && c.Acknowledged)
                .Select(c => c.Acknowledgement)
                .ToArray();

            conn.Enqueue(new TransportMessage<TransportConnectedClients>
            {
                Message = new TransportConnectedClients {Clients = acks}
            });
        }

        private void NotifyDisconnect(ITransportConnection conn)
        {
            if (conn.Acknowledged)
            {
                transportConnections.Where(acknowledged => acknowledged.Connected && acknowledged.Acknowledged)
                    .ToList()
                    .ForEach(acknowledged =>
                    {
                        acknowledged.Enqueue(new TransportMessage<TransportClientDisconnected>
                        {
                            Message = new TransportClientDisconnected
                            {
                                ClientAck = conn.Acknowledgement
                            }
                        });
                    });
            }
        }

        /// <summary>
        /// Admits only the types the transport's messages are made of: those of AlneBex.ServiceModel,
        /// strings and simple values, and the generic lists and dictionaries of them.
        /// </summary>
        private class TransportMessageBinder : SerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                var type = Type.GetType(typeName + ", " + assemblyName);
                if (type == null || !IsTransportType(type))
                    throw new SerializationException("Not a transport message type: " + typeName);
                return type;
            }

            private static bool IsTransportType(Type type) =>
                (type.Assembly == typeof(TransportMessage).Assembly || type.IsPrimitive || type == typeof(string) ||
                 type == typeof(Guid) || type == typeof(DateTime) || type == typeof(decimal) ||
                 type.IsGenericType && type.Namespace == "System.Collections.Generic" && type.Assembly == typeof(object).Assembly) &&
                type.GetGenericArguments().All(IsTransportType);
        }
    }
}
