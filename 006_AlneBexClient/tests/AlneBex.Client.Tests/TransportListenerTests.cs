using System;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Runtime.Serialization.Formatters.Binary;
using AlneBex.Client.Tcp;
using AlneBex.Client.Transport;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.ToClient;
using AlneBex.ServiceModel.Transport.ToService;
using Microsoft.ServiceBus;
using Ninject;
using Xunit;

namespace AlneBex.Client.Tests
{
    [Collection("Cloud")]
    public class TransportListenerTests
    {
        private readonly CloudFixture cloud;

        public TransportListenerTests(CloudFixture cloud)
        {
            this.cloud = cloud;
        }

        [Fact]
        public void ClientsAreAcknowledgedAnsweredAndRoutedToEachOther()
        {
            using (var kernel = cloud.CreateKernel())
            {
                var listener = kernel.Get<ITransportListener>();
                listener.Initialize(cloud.Resources(kernel));
                listener.Register(new EchoHandler());
                listener.Listen();
                try
                {
                    using (var outlook = Client.Connect(cloud, TransportClientType.OutlookTime))
                    using (var config = Client.Connect(cloud, TransportClientType.OTXConfigurationApp))
                    {
                        Assert.Empty(outlook.Receive<TransportConnectedClients>("Transport.ConnectedClients").Message.Clients);
                        Assert.Single(config.Receive<TransportConnectedClients>("Transport.ConnectedClients").Message.Clients);
                        Assert.Equal(config.Id, outlook.Receive<TransportClientConnected>("Transport.ClientConnected").Message.ClientAck.ClientIdentifier);

                        outlook.Send(new TransportMessage { MessageLabel = "PING", To = TransportClientType.Service });
                        outlook.Receive<object>("PONG");

                        config.Send(new TransportMessage { MessageLabel = "Test.Echo", To = TransportClientType.Service, RespondBackTo = config.Id });
                        config.Receive<object>("Test.Echoed");

                        config.Send(new TransportMessage { MessageLabel = "Test.ForOutlook", To = TransportClientType.OutlookTime });
                        outlook.Receive<object>("Test.ForOutlook");
                    }
                }
                finally
                {
                    listener.Stop();
                }
            }
        }

        [Fact]
        public void AClientWhoseFirstMessageIsNoAckIsDisconnected()
        {
            using (var kernel = cloud.CreateKernel())
            {
                var listener = kernel.Get<ITransportListener>();
                listener.Initialize(cloud.Resources(kernel));
                listener.Listen();
                try
                {
                    using (var client = Client.Connect(cloud, null))
                    {
                        client.Send(new TransportMessage { MessageLabel = "PING", To = TransportClientType.Service });
                        Assert.Throws<EndOfStreamException>(() => client.Receive<object>("PONG"));
                    }
                }
                finally
                {
                    listener.Stop();
                }
            }
        }

        [Fact]
        public void AClientSendingATypeOutsideTheTransportMessagesIsDisconnected()
        {
            using (var kernel = cloud.CreateKernel())
            {
                var listener = kernel.Get<ITransportListener>();
                listener.Initialize(cloud.Resources(kernel));
                listener.Listen();
                try
                {
                    using (var client = Client.Connect(cloud, TransportClientType.OutlookTime))
                    {
                        client.Send(new TransportMessage<Version> { Message = new Version(1, 0), MessageLabel = "PING", To = TransportClientType.Service });
                        Assert.Throws<EndOfStreamException>(() => client.Receive<object>("PONG"));
                    }
                }
                finally
                {
                    listener.Stop();
                }
            }
        }

        /// <summary>Answers "Test.Echo" to whoever asked, through the listener's queue.</summary>
        private class EchoHandler : ITransportMessageHandler
        {
            public bool Handle(TransportMessage message, ITransportQueue transportQueue)
            {
                if (message.MessageLabel != "Test.Echo")
                {
                    return false;
                }
                transportQueue.EnqueueMessage(new TransportMessage { MessageLabel = "Test.Echoed", To = TransportClientType.OTXConfigurationApp, RespondBackTo = message.RespondBackTo });
                return true;
            }
        }

        /// <summary>A desktop client speaking the transport's frames over the relay's TCP port.</summary>
        private class Client : IDisposable
        {
            private readonly TcpClient tcp = new TcpClient();
            private readonly PacketWriter writer = new PacketWriter(() => new Packet());
            private readonly PacketReader reader = new PacketReader(() => new Packet());
            private NetworkStream stream;

            public Guid Id { get; } = Guid.NewGuid();

            /// <summary>Connects, retrying while the listener opens, and sends an Ack unless type is null.</summary>
            public static Client Connect(CloudFixture cloud, TransportClientType? type)
            {
                var address = ServiceBusEnvironment.CreateServiceUri("sb", cloud.RelayNamespace, "transport");
                var client = new Client();
                for (var attempt = 0; !client.tcp.Connected; attempt++)
                {
                    try
                    {
                        client.tcp.Connect(address.Host, address.Port);
                    }
                    catch (SocketException) when (attempt < 50)
                    {
                        System.Threading.Thread.Sleep(200);
                    }
                }
                client.stream = client.tcp.GetStream();
                client.stream.ReadTimeout = 15000;
                if (type != null)
                {
                    client.Send(new TransportMessage<TransportAck> { Message = new TransportAck { ApplicationName = "Test", ClientType = type.Value, ClientIdentifier = client.Id } });
                }
                return client;
            }

            public void Send(TransportMessage message)
            {
                var bytes = writer.Write(message).Bytes;
                stream.Write(bytes, 0, bytes.Length);
            }

            /// <summary>Skips other messages until one with the label comes.</summary>
            public TransportMessage<T> Receive<T>(string label)
            {
                while (true)
                {
                    var header = ReadExactly(8);
                    var packet = reader.Read(header.Concat(ReadExactly(BitConverter.ToInt32(header, 4))).ToArray());
                    var message = (TransportMessage)new BinaryFormatter().Deserialize(new MemoryStream(packet.Bytes, 8, packet.Length));
                    if (message.MessageLabel == label)
                    {
                        return message as TransportMessage<T>;
                    }
                }
            }

            public void Dispose()
            {
                tcp.Close();
            }

            private byte[] ReadExactly(int count)
            {
                var bytes = new byte[count];
                for (var read = 0; read < count;)
                {
                    var n = stream.Read(bytes, read, count - read);
                    if (n == 0)
                    {
                        throw new EndOfStreamException();
                    }
                    read += n;
                }
                return bytes;
            }
        }
    }
}
