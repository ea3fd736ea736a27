using System;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Net.Sockets;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using System.Threading;
using AlneBex.Client.Initialization;
using AlneBex.Client.Tcp;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.OTWCompanyInfo.ToClient;
using AlneBex.ServiceModel.Transport.OTWCompanyInfo.ToService;
using AlneBex.ServiceModel.Transport.ToClient;
using AlneBex.ServiceModel.Transport.ToService;
using Common.Logging;
using Microsoft.ServiceBus;
using Microsoft.ServiceBus.Messaging;
using Newtonsoft.Json;
using Xunit;

namespace AlneBex.Service.Tests
{
    [Collection("Service")]
    public class ServiceTests
    {
        private readonly ServiceFixture fixture;

        public ServiceTests(ServiceFixture fixture)
        {
            this.fixture = fixture;
        }

        [Fact]
        public void StartBringsUpTheListenersAndModulesAndStopEndsThem()
        {
            var from = fixture.EventCount;
            RecordingModule.Initialized.Reset();
            RecordingModule.Uninitialized.Reset();
            var stopping = 0;
            var service = fixture.StartService();
            try
            {
                using (var client = TransportClient.Connect(fixture, TransportClientType.OutlookTime))
                {
                    client.Send(new TransportMessage { MessageLabel = "PING", To = TransportClientType.Service });
                    client.Receive<object>("PONG");
                }
                Assert.NotNull(fixture.WaitForLog(e => e.RenderedMessage == "ServiceBus Queue: Started", from));
                Assert.True(RecordingModule.Initialized.Wait(TimeSpan.FromSeconds(15)));
                foreach (var module in ModuleTypes())
                {
                    Assert.NotNull(fixture.WaitForLog(e => e.Source.Name == module.FullName, from));
                }
            }
            finally
            {
                stopping = fixture.EventCount;
                service.Stop();
            }
            Assert.True(RecordingModule.Uninitialized.IsSet);
            foreach (var module in ModuleTypes())
            {
                Assert.NotNull(fixture.WaitForLog(e => e.Source.Name == module.FullName, stopping));
            }
            Assert.NotNull(fixture.WaitForLog(e => e.RenderedMessage == "[SERVICE] Stopped.", from));
        }

        [Fact]
        public void AKillRequestStopsTheService()
        {
            var from = fixture.EventCount;
            var service = fixture.StartService();
            var killed = false;
            try
            {
                var initiator = Guid.NewGuid();
                var address = $"http://{fixture.RelayNamespace}/http/kill/{initiator}";
                using (var http = new HttpClient())
                {
                    for (var attempt = 0; ; attempt++)
                    {
                        try
                        {
                            http.PostAsync(address, new StringContent("null", Encoding.UTF8, "application/json")).Wait();
                            break;
                        }
                        catch (Exception) when (attempt < 100)
                        {
                            Thread.Sleep(200);
                        }
                    }
                }

                killed = fixture.WaitForLog(e => e.Level == LogLevel.Error && e.RenderedMessage.Contains(initiator.ToString()), from) != null;
                Assert.True(killed);
                // The kill stops the service on the relay's own request thread; the stop waits up to 30 s for the modules.
                Assert.NotNull(fixture.WaitForLog(e => e.RenderedMessage == "[SERVICE] Stopped.", from, seconds: 60));
            }
            finally
            {
                // Once the kill has reached the service its own stop is under way: a second Stop would uninitialize the modules twice.
                if (!killed) service.Stop();
            }
        }

        [Fact]
        public void TheServiceAnswersConnectionTestsAndPassesOnWIPLockDateChanges()
        {
            var service = fixture.StartService();
            try
            {
                using (var configApp = TransportClient.Connect(fixture, TransportClientType.OTXConfigurationApp))
                using (var desktop = TransportClient.Connect(fixture, TransportClientType.OutlookTime))
                {
                    configApp.Send(new TransportMessage<TestOTXConnectionMessage> { Message = new TestOTXConnectionMessage(), To = TransportClientType.Service, RespondBackTo = configApp.Id });
                    var answer = configApp.Receive<TransportClientConnected>("Transport.ClientConnected", m => m.RespondBackTo == configApp.Id);
                    Assert.Null(answer.Message.ClientAck);

                    desktop.Send(new TransportMessage<WIPLockDateChangedMessage> { Message = new WIPLockDateChangedMessage(), To = TransportClientType.Service });
                    Assert.Equal(Guid.Empty, configApp.Receive<RefreshWIPLockDateMessage>("RefreshWIPLockDate").RespondBackTo);
                }
            }
            finally
            {
                service.Stop();
            }
        }

        [Fact]
        public void AJobRequestFromTheCloudQueueIsWorkedByTheQueueModule()
        {
            var taxEntityID = new Random().Next(100000, int.MaxValue);
            var contactID = fixture.Scalar("INSERT INTO tblContacts (fldCompanyName, TaxEntityID) VALUES (@p0, @p1) SELECT CONVERT(int, SCOPE_IDENTITY())", "Service Tests Co", taxEntityID);
            var service = fixture.StartService();
            try
            {
                var request = new { JobType = "contact_updated", parameters = new { tax_entity_dto = JsonConvert.SerializeObject(new { ID = taxEntityID, FileAs = "Service Tests Ltd" }) } };
                MessagingFactory.Create(ServiceBusEnvironment.CreateServiceUri("sb", "alnebex-" + fixture.CompanyId, string.Empty), null).CreateQueueClient("job-requests")
                    .SendAsync(new BrokeredMessage(JsonConvert.SerializeObject(request)) { Label = "/job_request/" }).Wait();

                var until = DateTime.UtcNow.AddSeconds(30);
                while (fixture.Scalar("SELECT fldCompanyName FROM tblContactUpdateQueue WHERE ContactID = @p0", contactID) == null && DateTime.UtcNow < until)
                {
                    Thread.Sleep(200);
                }
                Assert.Equal("Service Tests Ltd", fixture.Scalar("SELECT fldCompanyName FROM tblContactUpdateQueue WHERE ContactID = @p0", contactID));
            }
            finally
            {
                service.Stop();
            }
        }

        [Fact]
        public void StartupIsRetriedUntilTheSignInServiceAnswers()
        {
            var from = fixture.EventCount;
            fixture.StopSignIn();
            var service = fixture.StartService();
            try
            {
                var failed = fixture.WaitForLog(e => e.Level == LogLevel.Fatal && e.RenderedMessage.Contains("Startup Failed"), from);
                Assert.NotNull(failed);
                fixture.StartSignIn();
                using (var client = TransportClient.Connect(fixture, TransportClientType.OutlookTime, 30))
                {
                    client.Send(new TransportMessage { MessageLabel = "PING", To = TransportClientType.Service });
                    client.Receive<object>("PONG");
                }
            }
            finally
            {
                service.Stop();
            }
        }

        [Fact]
        public void UnhandledExceptionsAreLoggedFatalWhenTheyEndTheProcess()
        {
            var from = fixture.EventCount;
            // Only the service's setup (kernel, logger), no start: a Stop during startup would leave the
            // startup running on, a second service beside the next test's.
            var service = new AlneBexService();
            service.InitOnce();
            var ending = new InvalidOperationException("ending");
            service.UnhandledException(ending, true);
            service.UnhandledException(new InvalidOperationException("not ending"), false);

            Assert.Equal(LogLevel.Fatal, fixture.WaitForLog(e => e.Exception == ending, from).Level);
            Assert.Equal(LogLevel.Error, fixture.WaitForLog(e => e.Exception?.Message == "not ending", from).Level);
        }

        /// <summary>The plug-in modules beside the service.</summary>
        private static Type[] ModuleTypes()
        {
            return AppDomain.CurrentDomain.GetAssemblies().Where(a => a.GetName().Name.EndsWith(".Module"))
                .SelectMany(a => a.GetTypes()).Where(t => t.IsSubclassOf(typeof(OTXModuleInitializer))).ToArray();
        }

        /// <summary>A module of the test assembly, found and run by the service like the plug-in modules.</summary>
        public class RecordingModule : OTXModuleInitializer
        {
            public static readonly ManualResetEventSlim Initialized = new ManualResetEventSlim();
            public static readonly ManualResetEventSlim Uninitialized = new ManualResetEventSlim();

            public override void Initialize() => Initialized.Set();

            public override void Uninitialize() => Uninitialized.Set();
        }

        /// <summary>A desktop client speaking the transport's frames over the relay's TCP port.</summary>
        private class TransportClient : IDisposable
        {
            private readonly TcpClient tcp = new TcpClient();
            private readonly PacketWriter writer = new PacketWriter(() => new Packet());
            private readonly PacketReader reader = new PacketReader(() => new Packet());
            private NetworkStream stream;

            public Guid Id { get; } = Guid.NewGuid();

            /// <summary>Connects, retrying while the service starts, and acknowledges as the given client type.</summary>
            public static TransportClient Connect(ServiceFixture fixture, TransportClientType type, int seconds = 15)
            {
                var address = ServiceBusEnvironment.CreateServiceUri("sb", fixture.RelayNamespace, "transport");
                var until = DateTime.UtcNow.AddSeconds(seconds);
                var client = new TransportClient();
                while (!client.tcp.Connected)
                {
                    try
                    {
                        client.tcp.Connect(address.Host, address.Port);
                    }
                    catch (SocketException) when (DateTime.UtcNow < until)
                    {
                        Thread.Sleep(200);
                    }
                }
                client.stream = client.tcp.GetStream();
                client.stream.ReadTimeout = 15000;
                client.Send(new TransportMessage<TransportAck> { Message = new TransportAck { ApplicationName = "Test", ClientType = type, ClientIdentifier = client.Id } });
                return client;
            }

            public void Send(TransportMessage message)
            {
                var bytes = writer.Write(message).Bytes;
                stream.Write(bytes, 0, bytes.Length);
            }

            /// <summary>Skips other messages until one with the label (and fitting) comes.</summary>
            public TransportMessage<T> Receive<T>(string label, Func<TransportMessage, bool> fits = null)
            {
                while (true)
                {
                    var header = ReadExactly(8);
                    var packet = reader.Read(header.Concat(ReadExactly(BitConverter.ToInt32(header, 4))).ToArray());
                    var message = (TransportMessage)new BinaryFormatter().Deserialize(new MemoryStream(packet.Bytes, 8, packet.Length));
                    if (message.MessageLabel == label && (fits == null || fits(message)))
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
