// Stand-in for the vendor's licence, update and error-report web services: the program.
// Usage: LicenseServer.exe <listen prefix, e.g. http://127.0.0.1:8733/> [data folder]
// PrireRia finds it through the registry values RegistrationEndpoint, LicenseEndpoint, UpdateEndpoint
// and MessageProxyEndpoint (Software\Dormetro\SecAttr); any path under the prefix is served.
using System;
using System.IO;
using System.Threading;

namespace LicenseServer
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 1 || args.Length > 2)
            {
                Console.Error.WriteLine("usage: LicenseServer.exe <listen prefix> [data folder]");
                return 2;
            }
            var data = args.Length > 1 ? args[1] : Path.Combine(Path.GetTempPath(), "license-standin");
            using (var server = new VendorServer(args[0], data, Console.Out))
            {
                server.Start();
                Console.WriteLine("Licence/update/error-report stand-in listening on {0}; data in {1}.", args[0], data);
                Thread.Sleep(Timeout.Infinite);
            }
            return 0;
        }
    }
}
