// Stand-in for Microsoft.Azure.Relay (not served here): a hybrid connection listener that accepts
// plain TCP connections on the host and port of its sb:// address (this machine, from settings),
// each handed out as a stream. Mono has no server-side WebSockets, so there is no WebSocket
// rendezvous; a client simply connects to that port.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Threading.Tasks;

namespace Microsoft.Azure.Relay
{
    public class HybridConnectionListener
    {
        private readonly Uri address;
        private TcpListener listener;

        public HybridConnectionListener(Uri address, TokenProvider tokenProvider)
        {
            this.address = address;
            TokenProvider = tokenProvider;
        }

        public event EventHandler Connecting;

        public event EventHandler Online;

        public event EventHandler Offline;

        public TokenProvider TokenProvider { get; }

        public Task OpenAsync()
        {
            Connecting?.Invoke(this, EventArgs.Empty);
            try
            {
                if (address.Port <= 0)
                {
                    throw new RelayException($"The address {address} names no port.", null);
                }
                listener = new TcpListener(Dns.GetHostAddresses(address.Host)[0], address.Port);
                listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
                listener.Start();
            }
            catch (SocketException e)
            {
                throw new RelayException($"Could not listen on {address}: {e.Message}", e);
            }
            Online?.Invoke(this, EventArgs.Empty);
            return Task.FromResult(0);
        }

        /// <summary>The next client's connection, or null once the listener is closed.</summary>
        public async Task<HybridConnectionStream> AcceptConnectionAsync()
        {
            try
            {
                return new HybridConnectionStream(await listener.AcceptTcpClientAsync());
            }
            catch (Exception e) when (e is ObjectDisposedException || e is SocketException || e is InvalidOperationException)
            {
                return null;
            }
        }

        public Task CloseAsync()
        {
            listener?.Stop();
            Offline?.Invoke(this, EventArgs.Empty);
            return Task.FromResult(0);
        }
    }

    public class HybridConnectionStream : Stream
    {
        private readonly TcpClient client;
        private readonly NetworkStream stream;

        internal HybridConnectionStream(TcpClient client)
        {
            this.client = client;
            stream = client.GetStream();
        }

        public override bool CanRead => true;
        public override bool CanSeek => false;
        public override bool CanWrite => true;
        public override long Length => throw new NotSupportedException();
        public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }

        public override int Read(byte[] buffer, int offset, int count) => stream.Read(buffer, offset, count);

        public override Task<int> ReadAsync(byte[] buffer, int offset, int count, CancellationToken cancellationToken) => stream.ReadAsync(buffer, offset, count, cancellationToken);

        public override void Write(byte[] buffer, int offset, int count) => stream.Write(buffer, offset, count);

        public override void Flush() => stream.Flush();

        public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();

        public override void SetLength(long value) => throw new NotSupportedException();

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                client.Close();
            }
            base.Dispose(disposing);
        }
    }

    public class TokenProvider
    {
        private TokenProvider(string sharedAccessSignature)
        {
            SharedAccessSignature = sharedAccessSignature;
        }

        public string SharedAccessSignature { get; }

        public static TokenProvider CreateSharedAccessSignatureTokenProvider(string sharedAccessSignature)
        {
            return new TokenProvider(sharedAccessSignature);
        }
    }

    public class RelayException : Exception
    {
        public RelayException(string message, Exception innerException) : base(message, innerException) { }
    }
}
