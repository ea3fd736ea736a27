// Stand-in card-payment API program: CardPaymentApi.exe <port>. Listens on http://127.0.0.1:<port>/
// until Ctrl+C. It settles no payment: every pay-now link reads unpaid and no transaction waits to be
// taken into the books (only a test, in-process, records one).
using System;
using System.Threading;

namespace CardPaymentApi
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            var server = new CardPaymentServer(int.Parse(args[0]));
            server.Start();
            Console.WriteLine("Card-payment API stand-in on " + server.Address);
            var stop = new ManualResetEvent(false);
            Console.CancelKeyPress += (sender, e) => { e.Cancel = true; stop.Set(); };
            stop.WaitOne();
            server.Dispose();
        }
    }
}
