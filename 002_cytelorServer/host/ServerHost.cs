// Parent host of the cytelor server: serves the management contract
// on net.tcp port 9011, starts one child per company registry folder and stops them all on Ctrl+C.
using System;
using System.Diagnostics;
using System.IO;
using System.ServiceModel;
using System.Threading;
using cytelor.ManagementContract;
using cytelor.Server.Management;

namespace cytelor.Server.Host
{
    public static class ServerHost
    {
        // The service name start.sh registers this program under with the service-control stand-in.
        private const string ServiceName = "cytelorServer";
        private static readonly ManualResetEvent stop = new ManualResetEvent(false);

        public static void Main(string[] args)
        {
            // The parent starts cytelor.serverchild.exe from the current directory.
            Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
            cytelorStartUp.PostLog += (message, logArgs) =>
            {
                Console.WriteLine(message);
                ManagementService.Log(message, "");
            };
            cytelorStartUp.PostError += (ex, fatal) =>
            {
                Console.WriteLine(ex);
                ManagementService.Log(ex.Message, ex.ToString());
            };
            cytelorStartUp.PerformUpdate += PerformUpdate;

            var host = new ServiceHost(typeof(ManagementService), new Uri(WCFUris.ManagementServiceURI()));
            host.AddServiceEndpoint(typeof(ISyncManagementService), new NetTcpBinding(SecurityMode.None), "");
            host.Open();
            Console.WriteLine("Management service on " + WCFUris.ManagementServiceURI() + "; Ctrl+C stops.");
            Console.CancelKeyPress += (sender, e) =>
            {
                e.Cancel = true;
                stop.Set();
            };

            cytelorStartUp.StartAllServices();
            stop.WaitOne();
            cytelorStartUp.StopAllServicesAndWait();
            host.Close();
        }

        /// <summary>
        /// A child reports its database updated to a newer version: mibeTec (005) waits for this
        /// program to stop, copies Updates\&lt;version&gt; beside the program folder over it and starts it again.
        /// </summary>
        private static void PerformUpdate(string version)
        {
            var programFolder = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar);
            var updateFolder = Path.Combine(Path.GetDirectoryName(programFolder), "Updates", version);
            Process.Start(Path.Combine(programFolder, "mibeTec.exe"), $"\"{updateFolder}\" \"{programFolder}\" {ServiceName}");
            stop.Set();
        }
    }
}
