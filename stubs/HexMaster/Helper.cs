// Stand-in for HexMaster.Helper (not to be had): runs Windows services inside a console program.
// Run calls each service's OnStart (with the program's command-line arguments), then waits for
// Ctrl+C or the end of standard input, and calls each service's OnStop in reverse order.
using System;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.ServiceProcess;
using System.Threading;

namespace HexMaster
{
    public static class Helper
    {
        public static void Run(ServiceBase[] services)
        {
            var stop = new ManualResetEvent(false);
            Console.CancelKeyPress += (sender, e) => { e.Cancel = true; stop.Set(); };
            new Thread(() => { while (Console.In.ReadLine() != null) { } stop.Set(); }) { IsBackground = true }.Start();

            var args = Environment.GetCommandLineArgs().Skip(1).ToArray();
            foreach (var service in services)
            {
                Call(service, "OnStart", new object[] { args });
                Console.WriteLine("{0} started.", service.ServiceName);
            }
            Console.WriteLine("Press Ctrl+C (or end the input) to stop.");
            stop.WaitOne();

            foreach (var service in services.Reverse())
            {
                Call(service, "OnStop");
                Console.WriteLine("{0} stopped.", service.ServiceName);
            }
        }

        private static void Call(ServiceBase service, string method, params object[] args)
        {
            try
            {
                typeof(ServiceBase).GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(service, args);
            }
            catch (TargetInvocationException e)
            {
                ExceptionDispatchInfo.Capture(e.InnerException).Throw();
            }
        }
    }
}
