// Stand-in notification hub program: NotificationHub.exe [address] [recordFile]; the address
// defaults to http://127.0.0.1:8740/NotificationService, the record file to notifications.log in the
// current folder. Runs until Ctrl+C.
using System;
using System.Threading;

namespace NotificationHub
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            string address = args.Length > 0 ? args[0] : "http://127.0.0.1:8740/NotificationService";
            string recordFile = args.Length > 1 ? args[1] : "notifications.log";
            var host = NotificationService.Open(address, recordFile);
            Console.WriteLine("Notification hub stand-in on " + address + ", recording to " + recordFile);
            var stop = new ManualResetEvent(false);
            Console.CancelKeyPress += (sender, e) => { e.Cancel = true; stop.Set(); };
            stop.WaitOne();
            host.Close();
        }
    }
}
