// Stand-in SMTP relay program: SmtpServer.exe <port> [mail folder, default $TMPDIR/smtp-standin].
// Listens on 127.0.0.1:<port> until Ctrl+C and stores each message it is sent in a folder of its own
// under the mail folder (message.eml, envelope.txt and the attachments as files).
using System;
using System.IO;
using System.Threading;

namespace SmtpServer
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            var folder = args.Length > 1 ? args[1] : Path.Combine(Path.GetTempPath(), "smtp-standin");
            var server = new MailServer(int.Parse(args[0]), folder);
            server.Start();
            Console.WriteLine($"SMTP stand-in on 127.0.0.1:{server.Port}, mail in {folder}");
            var stop = new ManualResetEvent(false);
            Console.CancelKeyPress += (sender, e) => { e.Cancel = true; stop.Set(); };
            stop.WaitOne();
            server.Dispose();
        }
    }
}
