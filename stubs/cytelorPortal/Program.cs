// Stand-in portal service program: cytelorPortal.exe <port> <e-mail> <password> [<client e-mail> <client password>].
// Listens on http://127.0.0.1:<port>/ until Ctrl+C with one portal account (the firm's portal manager) that signs in
// with that e-mail address and password, and optionally one of the firm's clients with a portal user that signs in
// with the client's; everything it is sent is kept in memory for the life of the process.
using System;
using System.Threading;

namespace cytelorPortal
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            var server = new PortalServer(int.Parse(args[0]));
            server.AddAccount(args[1], args[2]);
            if (args.Length > 4)
                server.AddClient(args[3], args[4]);
            server.Start();
            Console.WriteLine("Portal stand-in on " + server.Address + " (sign in as " + args[1] + ")");
            var stop = new ManualResetEvent(false);
            Console.CancelKeyPress += (sender, e) => { e.Cancel = true; stop.Set(); };
            stop.WaitOne();
            server.Dispose();
        }
    }
}
