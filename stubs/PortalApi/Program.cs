// Stand-in portal web API program: PortalApi.exe <port> [token lifetime in seconds, default 3600].
// Listens on http://127.0.0.1:<port>/ (the API under /api) until Ctrl+C; everything it is sent is
// kept in memory for the life of the process.
using System;
using System.Threading;

namespace PortalApi
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            var server = new PortalServer(int.Parse(args[0]));
            if (args.Length > 1)
                server.TokenLifetime = TimeSpan.FromSeconds(int.Parse(args[1]));
            server.Start();
            Console.WriteLine("Portal API stand-in on " + server.Address + "/api");
            var stop = new ManualResetEvent(false);
            Console.CancelKeyPress += (sender, e) => { e.Cancel = true; stop.Set(); };
            stop.WaitOne();
            server.Dispose();
        }
    }
}
