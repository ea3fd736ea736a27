// Stand-in for an Exchange server: the program.
// Usage: ExchangeMailbox.exe <listen prefix, e.g. http://127.0.0.1:9400/> <seed file>
// The seed file names the mailboxes and their sign-ins (see MailboxServer). Employees point their
// Exchange server URL at <prefix>EWS/Exchange.asmx; Autodiscover finds it through the setting
// EWS_AUTODISCOVER_URL = <prefix>autodiscover/.
using System;
using System.IO;
using System.Threading;
using Newtonsoft.Json.Linq;

namespace ExchangeMailbox
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length != 2)
            {
                Console.Error.WriteLine("usage: ExchangeMailbox.exe <listen prefix> <seed file>");
                return 2;
            }
            var server = new MailboxServer(args[0], JObject.Parse(File.ReadAllText(args[1])));
            server.Start();
            Console.WriteLine($"Mailbox stand-in listening on {server.EwsUrl} (autodiscover {server.AutodiscoverUrl}).");
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }
}
