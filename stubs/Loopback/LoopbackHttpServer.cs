// Shared by the stand-in web servers (CardPaymentApi, PortalApi, cytelorPortal; each links this
// file): an HttpListener on 127.0.0.1 at the given port, each request served on a pool thread.
using System;
using System.Net;
using System.Threading;

namespace Loopback
{
    public abstract class LoopbackHttpServer : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();

        protected LoopbackHttpServer(int port)
        {
            Address = "http://127.0.0.1:" + port;
            listener.Prefixes.Add(Address + "/");
        }

        public string Address { get; }

        public void Start()
        {
            listener.Start();
            new Thread(() =>
            {
                while (listener.IsListening)
                {
                    HttpListenerContext context;
                    try { context = listener.GetContext(); } catch (Exception) { return; }
                    ThreadPool.QueueUserWorkItem(_ => Serve(context));
                }
            }) { IsBackground = true }.Start();
        }

        public void Dispose()
        {
            listener.Close();
        }

        protected abstract void Serve(HttpListenerContext context);
    }
}
